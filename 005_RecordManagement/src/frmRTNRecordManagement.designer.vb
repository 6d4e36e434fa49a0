Partial Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNRecordManagement))
        Me.BarManagerRecordMgr = New DevExpress.XtraBars.BarManager(Me.components)
        Me.StatusBarRecordMgr = New DevExpress.XtraBars.Bar()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarLargeButtonItem1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.tbtnNewRecord = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.tbtnReport1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.tbtnCheckout1 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.nbiNewRecord = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiSearchEdit = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiAuditLogRecord = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiCustomFields = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiHoldType = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiFicalYear = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiCo = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiAuditlogCircu = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiCreateBatch = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiOpenBatch = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiApprovedBatch = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiDisposedBatch = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiAuditLogDispo = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiRecordSeriesViewEdit = New DevExpress.XtraNavBar.NavBarItem()
        Me.NbRecord = New DevExpress.XtraNavBar.NavBarGroup()
        Me.nbRecordSeries = New DevExpress.XtraNavBar.NavBarGroup()
        Me.nbiRTNSecurity = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiSettings = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbCirculation = New DevExpress.XtraNavBar.NavBarGroup()
        Me.nbiCheckinOut = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbDisposition = New DevExpress.XtraNavBar.NavBarGroup()
        Me.nbiRejectedBatch = New DevExpress.XtraNavBar.NavBarItem()
        Me.nbiRTNDisposedReport = New DevExpress.XtraNavBar.NavBarItem()
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl()
        Me.imgReCmgrSmall = New DevExpress.Utils.ImageCollection(Me.components)
        Me.grpRecordMgmt = New DevExpress.XtraEditors.GroupControl()
        Me.tcRecordMgmt = New DevExpress.XtraTab.XtraTabControl()
        Me.tpSearchRecords = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlSearchRecords = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrintSearchRecord = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCreateBatch = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCOCIRecord = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditRecord = New DevExpress.XtraEditors.SimpleButton()
        Me.gdRecordsSearch = New DevExpress.XtraGrid.GridControl()
        Me.gvRecordsSearch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpAuditlogRecord = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlRecordLog = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrintRecordLog = New DevExpress.XtraEditors.SimpleButton()
        Me.gdRecordLog = New DevExpress.XtraGrid.GridControl()
        Me.gvRecordLog = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pnlSepaceRecordLog = New DevExpress.XtraEditors.PanelControl()
        Me.pnlRecordLogTop = New DevExpress.XtraEditors.PanelControl()
        Me.CmdShowRecordLog = New DevExpress.XtraEditors.SimpleButton()
        Me.lblDispDateThrough = New DevExpress.XtraEditors.LabelControl()
        Me.dtEndDateRecordLog = New DevExpress.XtraEditors.DateEdit()
        Me.dtStartDateRecordLog = New DevExpress.XtraEditors.DateEdit()
        Me.rdDateRangeRecordLog = New DevExpress.XtraEditors.RadioGroup()
        Me.tpCustomFields = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlCustomFields = New DevExpress.XtraEditors.PanelControl()
        Me.grpCustomFields = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCloseCustomField = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdMoveUpCF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdMoveDownCF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNewCF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditCF = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteCF = New DevExpress.XtraEditors.SimpleButton()
        Me.gdCustomFields = New DevExpress.XtraGrid.GridControl()
        Me.gvCustomFields = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpHoldType = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlHoldType = New DevExpress.XtraEditors.PanelControl()
        Me.grpHoldType = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCloseHold = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditHoldtype = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteHoldtype = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAddHoldtype = New DevExpress.XtraEditors.SimpleButton()
        Me.gdHoldType = New DevExpress.XtraGrid.GridControl()
        Me.gvHoldType = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemDateEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.tpCheckOut = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlCORecord = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrintCheckoutRecords = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCheckin = New DevExpress.XtraEditors.SimpleButton()
        Me.gdCORecord = New DevExpress.XtraGrid.GridControl()
        Me.gvCORecord = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpCirculation = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlCirculation = New DevExpress.XtraEditors.PanelControl()
        Me.grpCirculation = New DevExpress.XtraEditors.GroupControl()
        Me.grpCirculatationSe = New DevExpress.XtraEditors.GroupControl()
        Me.pnlCOUserSettings = New DevExpress.XtraEditors.PanelControl()
        Me.cmdEmailTemplate = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDefaultDuetime = New DevExpress.XtraEditors.LabelControl()
        Me.lblDefaultRem = New DevExpress.XtraEditors.LabelControl()
        Me.spnCOEmailReminder = New DevExpress.XtraEditors.SpinEdit()
        Me.chkCOEmailReminder = New DevExpress.XtraEditors.CheckEdit()
        Me.spnCODueTime = New DevExpress.XtraEditors.SpinEdit()
        Me.cmdCloseCirculation = New DevExpress.XtraEditors.SimpleButton()
        Me.gdCOUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvCOUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdAddCOUser = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteCOUser = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditCOUser = New DevExpress.XtraEditors.SimpleButton()
        Me.tpFiscalYear = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlFiscalYear = New DevExpress.XtraEditors.PanelControl()
        Me.grpFiscalYear = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCloseFY = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditFY = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteFY = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAddFY = New DevExpress.XtraEditors.SimpleButton()
        Me.gdYearDefinition = New DevExpress.XtraGrid.GridControl()
        Me.gvYearDefinition = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemDateEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
        Me.tpSecurity = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlSecurity = New DevExpress.XtraEditors.PanelControl()
        Me.grpSecurity = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.cmdCloseSecurity = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditRTNSecurity = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAddRTNSecurity = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdRemoveRTNSecurity = New DevExpress.XtraEditors.SimpleButton()
        Me.gdRTNRight = New DevExpress.XtraGrid.GridControl()
        Me.gvRTNRight = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpRecordSeries = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlRecordSeries = New DevExpress.XtraEditors.PanelControl()
        Me.grpRecordSeries = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCloseRecordSeries = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdNewRecordSeriesRoot = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditDeleteSeries = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditRecordSeries = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdNewRecordSeries = New DevExpress.XtraEditors.SimpleButton()
        Me.trvRecordSeries = New DevExpress.XtraTreeList.TreeList()
        Me.tpOpenBatch = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlOpenBatch = New DevExpress.XtraEditors.PanelControl()
        Me.cmdViewOpenBatch = New DevExpress.XtraEditors.SimpleButton()
        Me.gdOpenBatch = New DevExpress.XtraGrid.GridControl()
        Me.gvOpenBatch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpApprovedBatch = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlApprovedBatch = New DevExpress.XtraEditors.PanelControl()
        Me.cmdViewApprovedBatch = New DevExpress.XtraEditors.SimpleButton()
        Me.gdApprovedBatch = New DevExpress.XtraGrid.GridControl()
        Me.gvApprovedBatch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpDisposedBatch = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlDestroyedBatch = New DevExpress.XtraEditors.PanelControl()
        Me.cmdViewDisposedBatch = New DevExpress.XtraEditors.SimpleButton()
        Me.gdDisposedBatch = New DevExpress.XtraGrid.GridControl()
        Me.gvDisposedBatch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpCheckoutLog = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlCOLog = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrintCOLog = New DevExpress.XtraEditors.SimpleButton()
        Me.gdCOlog = New DevExpress.XtraGrid.GridControl()
        Me.gvCOLog = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pnlSpaceCheckOutLog = New DevExpress.XtraEditors.PanelControl()
        Me.pnlCheckOutLog = New DevExpress.XtraEditors.PanelControl()
        Me.cmdShowCheckoutLog = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.dtEndDateCheckOutLog = New DevExpress.XtraEditors.DateEdit()
        Me.dtStartDateCheckOutLog = New DevExpress.XtraEditors.DateEdit()
        Me.rdCheckoutLog = New DevExpress.XtraEditors.RadioGroup()
        Me.tpBatchLog = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlBatchLog = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrintBatchLog = New DevExpress.XtraEditors.SimpleButton()
        Me.gdBatchLog = New DevExpress.XtraGrid.GridControl()
        Me.gvBatchLog = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pnlBatchLogTop = New DevExpress.XtraEditors.PanelControl()
        Me.cmdShowBatchLog = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.dtEndDateBatchLog = New DevExpress.XtraEditors.DateEdit()
        Me.dtStartDateBatchLog = New DevExpress.XtraEditors.DateEdit()
        Me.rdBatchLog = New DevExpress.XtraEditors.RadioGroup()
        Me.tpNewRecord = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlNewRecord = New DevExpress.XtraEditors.PanelControl()
        Me.tpRejectedBatch = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlRejectedBatch = New DevExpress.XtraEditors.PanelControl()
        Me.gdRejectedBatch = New DevExpress.XtraGrid.GridControl()
        Me.gvRejectedBatch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdFilterPanel = New DevExpress.XtraEditors.SimpleButton()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.BarLargeButtonItem2 = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.pnlMenu = New DevExpress.XtraEditors.PanelControl()
        Me.lblHeaderValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeaderRecMgmt = New DevExpress.XtraEditors.LabelControl()
        CType(Me.BarManagerRecordMgr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgReCmgrSmall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRecordMgmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRecordMgmt.SuspendLayout()
        CType(Me.tcRecordMgmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcRecordMgmt.SuspendLayout()
        Me.tpSearchRecords.SuspendLayout()
        CType(Me.pnlSearchRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearchRecords.SuspendLayout()
        CType(Me.gdRecordsSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvRecordsSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpAuditlogRecord.SuspendLayout()
        CType(Me.pnlRecordLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRecordLog.SuspendLayout()
        CType(Me.gdRecordLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvRecordLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSepaceRecordLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlRecordLogTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRecordLogTop.SuspendLayout()
        CType(Me.dtEndDateRecordLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEndDateRecordLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateRecordLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateRecordLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdDateRangeRecordLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCustomFields.SuspendLayout()
        CType(Me.pnlCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCustomFields.SuspendLayout()
        CType(Me.grpCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCustomFields.SuspendLayout()
        CType(Me.gdCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpHoldType.SuspendLayout()
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHoldType.SuspendLayout()
        CType(Me.grpHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpHoldType.SuspendLayout()
        CType(Me.gdHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit2.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCheckOut.SuspendLayout()
        CType(Me.pnlCORecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCORecord.SuspendLayout()
        CType(Me.gdCORecord, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCORecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCirculation.SuspendLayout()
        CType(Me.pnlCirculation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCirculation.SuspendLayout()
        CType(Me.grpCirculation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCirculation.SuspendLayout()
        CType(Me.grpCirculatationSe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCirculatationSe.SuspendLayout()
        CType(Me.pnlCOUserSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOUserSettings.SuspendLayout()
        CType(Me.spnCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnCODueTime.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdCOUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCOUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpFiscalYear.SuspendLayout()
        CType(Me.pnlFiscalYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFiscalYear.SuspendLayout()
        CType(Me.grpFiscalYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFiscalYear.SuspendLayout()
        CType(Me.gdYearDefinition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvYearDefinition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemDateEdit1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSecurity.SuspendLayout()
        CType(Me.pnlSecurity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSecurity.SuspendLayout()
        CType(Me.grpSecurity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSecurity.SuspendLayout()
        CType(Me.gdRTNRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvRTNRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpRecordSeries.SuspendLayout()
        CType(Me.pnlRecordSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRecordSeries.SuspendLayout()
        CType(Me.grpRecordSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRecordSeries.SuspendLayout()
        CType(Me.trvRecordSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOpenBatch.SuspendLayout()
        CType(Me.pnlOpenBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOpenBatch.SuspendLayout()
        CType(Me.gdOpenBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvOpenBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpApprovedBatch.SuspendLayout()
        CType(Me.pnlApprovedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlApprovedBatch.SuspendLayout()
        CType(Me.gdApprovedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvApprovedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDisposedBatch.SuspendLayout()
        CType(Me.pnlDestroyedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDestroyedBatch.SuspendLayout()
        CType(Me.gdDisposedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvDisposedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpCheckoutLog.SuspendLayout()
        CType(Me.pnlCOLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOLog.SuspendLayout()
        CType(Me.gdCOlog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCOLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSpaceCheckOutLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlCheckOutLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCheckOutLog.SuspendLayout()
        CType(Me.dtEndDateCheckOutLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEndDateCheckOutLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateCheckOutLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateCheckOutLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdCheckoutLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpBatchLog.SuspendLayout()
        CType(Me.pnlBatchLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBatchLog.SuspendLayout()
        CType(Me.gdBatchLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvBatchLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBatchLogTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBatchLogTop.SuspendLayout()
        CType(Me.dtEndDateBatchLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEndDateBatchLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateBatchLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartDateBatchLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdBatchLog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpNewRecord.SuspendLayout()
        CType(Me.pnlNewRecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpRejectedBatch.SuspendLayout()
        CType(Me.pnlRejectedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRejectedBatch.SuspendLayout()
        CType(Me.gdRejectedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvRejectedBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMenu.SuspendLayout()
        Me.SuspendLayout()
        'BarManagerRecordMgr
        Me.BarManagerRecordMgr.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.StatusBarRecordMgr})
        Me.BarManagerRecordMgr.DockControls.Add(Me.barDockControlTop)
        Me.BarManagerRecordMgr.DockControls.Add(Me.barDockControlBottom)
        Me.BarManagerRecordMgr.DockControls.Add(Me.barDockControlLeft)
        Me.BarManagerRecordMgr.DockControls.Add(Me.barDockControlRight)
        Me.BarManagerRecordMgr.Form = Me
        Me.BarManagerRecordMgr.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarLargeButtonItem1, Me.tbtnNewRecord, Me.tbtnReport1, Me.tbtnCheckout1})
        Me.BarManagerRecordMgr.MaxItemId = 8
        Me.BarManagerRecordMgr.StatusBar = Me.StatusBarRecordMgr
        'StatusBarRecordMgr
        Me.StatusBarRecordMgr.BarName = "Status bar"
        Me.StatusBarRecordMgr.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.StatusBarRecordMgr.DockCol = 0
        Me.StatusBarRecordMgr.DockRow = 0
        Me.StatusBarRecordMgr.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.StatusBarRecordMgr.OptionsBar.AllowQuickCustomization = False
        Me.StatusBarRecordMgr.OptionsBar.DrawDragBorder = False
        Me.StatusBarRecordMgr.OptionsBar.MultiLine = True
        Me.StatusBarRecordMgr.OptionsBar.UseWholeRow = True
        resources.ApplyResources(Me.StatusBarRecordMgr, "StatusBarRecordMgr")
        'barDockControlTop
        Me.barDockControlTop.CausesValidation = False
        resources.ApplyResources(Me.barDockControlTop, "barDockControlTop")
        Me.barDockControlTop.Manager = Me.BarManagerRecordMgr
        'barDockControlBottom
        Me.barDockControlBottom.CausesValidation = False
        resources.ApplyResources(Me.barDockControlBottom, "barDockControlBottom")
        Me.barDockControlBottom.Manager = Me.BarManagerRecordMgr
        'barDockControlLeft
        Me.barDockControlLeft.CausesValidation = False
        resources.ApplyResources(Me.barDockControlLeft, "barDockControlLeft")
        Me.barDockControlLeft.Manager = Me.BarManagerRecordMgr
        'barDockControlRight
        Me.barDockControlRight.CausesValidation = False
        resources.ApplyResources(Me.barDockControlRight, "barDockControlRight")
        Me.barDockControlRight.Manager = Me.BarManagerRecordMgr
        'BarLargeButtonItem1
        resources.ApplyResources(Me.BarLargeButtonItem1, "BarLargeButtonItem1")
        Me.BarLargeButtonItem1.Id = 3
        Me.BarLargeButtonItem1.Name = "BarLargeButtonItem1"
        'tbtnNewRecord
        resources.ApplyResources(Me.tbtnNewRecord, "tbtnNewRecord")
        Me.tbtnNewRecord.Id = 5
        Me.tbtnNewRecord.ImageOptions.ImageIndex = CType(resources.GetObject("tbtnNewRecord.ImageOptions.ImageIndex"), Integer)
        Me.tbtnNewRecord.Name = "tbtnNewRecord"
        'tbtnReport1
        resources.ApplyResources(Me.tbtnReport1, "tbtnReport1")
        Me.tbtnReport1.Id = 6
        Me.tbtnReport1.ImageOptions.ImageIndex = CType(resources.GetObject("tbtnReport1.ImageOptions.ImageIndex"), Integer)
        Me.tbtnReport1.Name = "tbtnReport1"
        'tbtnCheckout1
        resources.ApplyResources(Me.tbtnCheckout1, "tbtnCheckout1")
        Me.tbtnCheckout1.Id = 7
        Me.tbtnCheckout1.ImageOptions.ImageIndex = CType(resources.GetObject("tbtnCheckout1.ImageOptions.ImageIndex"), Integer)
        Me.tbtnCheckout1.Name = "tbtnCheckout1"
        'nbiNewRecord
        resources.ApplyResources(Me.nbiNewRecord, "nbiNewRecord")
        Me.nbiNewRecord.ImageOptions.LargeImageIndex = 17
        Me.nbiNewRecord.ImageOptions.SmallImageIndex = 3
        Me.nbiNewRecord.Name = "nbiNewRecord"
        Me.nbiNewRecord.Tag = "14"
        'nbiSearchEdit
        resources.ApplyResources(Me.nbiSearchEdit, "nbiSearchEdit")
        Me.nbiSearchEdit.ImageOptions.SmallImageIndex = 4
        Me.nbiSearchEdit.Name = "nbiSearchEdit"
        Me.nbiSearchEdit.Tag = "0"
        'nbiAuditLogRecord
        resources.ApplyResources(Me.nbiAuditLogRecord, "nbiAuditLogRecord")
        Me.nbiAuditLogRecord.ImageOptions.SmallImageIndex = 5
        Me.nbiAuditLogRecord.Name = "nbiAuditLogRecord"
        Me.nbiAuditLogRecord.Tag = "1"
        'nbiCustomFields
        resources.ApplyResources(Me.nbiCustomFields, "nbiCustomFields")
        Me.nbiCustomFields.ImageOptions.SmallImageIndex = 20
        Me.nbiCustomFields.Name = "nbiCustomFields"
        Me.nbiCustomFields.Tag = "2"
        'nbiHoldType
        resources.ApplyResources(Me.nbiHoldType, "nbiHoldType")
        Me.nbiHoldType.ImageOptions.SmallImageIndex = 21
        Me.nbiHoldType.Name = "nbiHoldType"
        Me.nbiHoldType.Tag = "3"
        'nbiFicalYear
        resources.ApplyResources(Me.nbiFicalYear, "nbiFicalYear")
        Me.nbiFicalYear.ImageOptions.SmallImageIndex = 23
        Me.nbiFicalYear.Name = "nbiFicalYear"
        Me.nbiFicalYear.Tag = "6"
        'nbiCo
        resources.ApplyResources(Me.nbiCo, "nbiCo")
        Me.nbiCo.ImageOptions.SmallImageIndex = 30
        Me.nbiCo.Name = "nbiCo"
        Me.nbiCo.Tag = "4"
        'nbiAuditlogCircu
        resources.ApplyResources(Me.nbiAuditlogCircu, "nbiAuditlogCircu")
        Me.nbiAuditlogCircu.ImageOptions.SmallImageIndex = 9
        Me.nbiAuditlogCircu.Name = "nbiAuditlogCircu"
        Me.nbiAuditlogCircu.Tag = "12"
        'nbiCreateBatch
        resources.ApplyResources(Me.nbiCreateBatch, "nbiCreateBatch")
        Me.nbiCreateBatch.ImageOptions.SmallImageIndex = 11
        Me.nbiCreateBatch.Name = "nbiCreateBatch"
        Me.nbiCreateBatch.Tag = "50"
        'nbiOpenBatch
        resources.ApplyResources(Me.nbiOpenBatch, "nbiOpenBatch")
        Me.nbiOpenBatch.ImageOptions.SmallImageIndex = 12
        Me.nbiOpenBatch.Name = "nbiOpenBatch"
        Me.nbiOpenBatch.Tag = "9"
        'nbiApprovedBatch
        resources.ApplyResources(Me.nbiApprovedBatch, "nbiApprovedBatch")
        Me.nbiApprovedBatch.ImageOptions.SmallImageIndex = 13
        Me.nbiApprovedBatch.Name = "nbiApprovedBatch"
        Me.nbiApprovedBatch.Tag = "10"
        'nbiDisposedBatch
        resources.ApplyResources(Me.nbiDisposedBatch, "nbiDisposedBatch")
        Me.nbiDisposedBatch.ImageOptions.SmallImageIndex = 15
        Me.nbiDisposedBatch.Name = "nbiDisposedBatch"
        Me.nbiDisposedBatch.Tag = "11"
        'nbiAuditLogDispo
        resources.ApplyResources(Me.nbiAuditLogDispo, "nbiAuditLogDispo")
        Me.nbiAuditLogDispo.ImageOptions.SmallImageIndex = 16
        Me.nbiAuditLogDispo.Name = "nbiAuditLogDispo"
        Me.nbiAuditLogDispo.Tag = "13"
        'nbiRecordSeriesViewEdit
        resources.ApplyResources(Me.nbiRecordSeriesViewEdit, "nbiRecordSeriesViewEdit")
        Me.nbiRecordSeriesViewEdit.ImageOptions.SmallImageIndex = 18
        Me.nbiRecordSeriesViewEdit.Name = "nbiRecordSeriesViewEdit"
        Me.nbiRecordSeriesViewEdit.Tag = "8"
        'NbRecord
        Me.NbRecord.AllowHtmlString = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(Me.NbRecord, "NbRecord")
        Me.NbRecord.Expanded = True
        Me.NbRecord.ImageOptions.SmallImageIndex = 1
        Me.NbRecord.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiNewRecord), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiSearchEdit), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiAuditLogRecord)})
        Me.NbRecord.Name = "NbRecord"
        'nbRecordSeries
        Me.nbRecordSeries.AllowHtmlString = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(Me.nbRecordSeries, "nbRecordSeries")
        Me.nbRecordSeries.Expanded = True
        Me.nbRecordSeries.ImageOptions.SmallImageIndex = 17
        Me.nbRecordSeries.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiRecordSeriesViewEdit), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiRTNSecurity), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiCustomFields), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiHoldType), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiSettings), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiFicalYear)})
        Me.nbRecordSeries.Name = "nbRecordSeries"
        'nbiRTNSecurity
        resources.ApplyResources(Me.nbiRTNSecurity, "nbiRTNSecurity")
        Me.nbiRTNSecurity.ImageOptions.SmallImageIndex = 19
        Me.nbiRTNSecurity.Name = "nbiRTNSecurity"
        Me.nbiRTNSecurity.Tag = "7"
        'nbiSettings
        resources.ApplyResources(Me.nbiSettings, "nbiSettings")
        Me.nbiSettings.ImageOptions.SmallImageIndex = 22
        Me.nbiSettings.Name = "nbiSettings"
        Me.nbiSettings.Tag = "5"
        'nbCirculation
        Me.nbCirculation.AllowHtmlString = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(Me.nbCirculation, "nbCirculation")
        Me.nbCirculation.Expanded = True
        Me.nbCirculation.ImageOptions.SmallImageIndex = 6
        Me.nbCirculation.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiCheckinOut), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiCo), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiAuditlogCircu)})
        Me.nbCirculation.Name = "nbCirculation"
        'nbiCheckinOut
        resources.ApplyResources(Me.nbiCheckinOut, "nbiCheckinOut")
        Me.nbiCheckinOut.ImageOptions.SmallImageIndex = 7
        Me.nbiCheckinOut.Name = "nbiCheckinOut"
        'nbDisposition
        Me.nbDisposition.AllowHtmlString = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(Me.nbDisposition, "nbDisposition")
        Me.nbDisposition.Expanded = True
        Me.nbDisposition.ImageOptions.SmallImageIndex = 10
        Me.nbDisposition.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiCreateBatch), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiOpenBatch), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiApprovedBatch), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiRejectedBatch), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiDisposedBatch), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiAuditLogDispo)})
        Me.nbDisposition.Name = "nbDisposition"
        'nbiRejectedBatch
        resources.ApplyResources(Me.nbiRejectedBatch, "nbiRejectedBatch")
        Me.nbiRejectedBatch.ImageOptions.SmallImageIndex = 14
        Me.nbiRejectedBatch.Name = "nbiRejectedBatch"
        Me.nbiRejectedBatch.Tag = "15"
        'nbiRTNDisposedReport
        resources.ApplyResources(Me.nbiRTNDisposedReport, "nbiRTNDisposedReport")
        Me.nbiRTNDisposedReport.Name = "nbiRTNDisposedReport"
        Me.nbiRTNDisposedReport.Tag = "16"
        'NavBarControl1
        Me.NavBarControl1.ActiveGroup = Me.NbRecord
        resources.ApplyResources(Me.NavBarControl1, "NavBarControl1")
        Me.NavBarControl1.DragDropFlags = CType(0, DevExpress.XtraNavBar.NavBarDragDrop)
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NbRecord, Me.nbCirculation, Me.nbDisposition, Me.nbRecordSeries})
        Me.NavBarControl1.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.nbiNewRecord, Me.nbiSearchEdit, Me.nbiAuditLogRecord, Me.nbiCustomFields, Me.nbiHoldType, Me.nbiFicalYear, Me.nbiCo, Me.nbiAuditlogCircu, Me.nbiCreateBatch, Me.nbiOpenBatch, Me.nbiApprovedBatch, Me.nbiDisposedBatch, Me.nbiAuditLogDispo, Me.nbiRecordSeriesViewEdit, Me.nbiRejectedBatch, Me.nbiRTNDisposedReport, Me.nbiSettings, Me.nbiRTNSecurity, Me.nbiCheckinOut})
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = CType(resources.GetObject("resource.ExpandedWidth"), Integer)
        Me.NavBarControl1.SmallImages = Me.imgReCmgrSmall
        'imgReCmgrSmall
        Me.imgReCmgrSmall.ImageStream = CType(resources.GetObject("imgReCmgrSmall.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.imgReCmgrSmall.Images.SetKeyName(0, "checkouted-record-2.png")
        Me.imgReCmgrSmall.Images.SetKeyName(1, "record-small.png")
        Me.imgReCmgrSmall.Images.SetKeyName(2, "Document_Line_16.png")
        Me.imgReCmgrSmall.Images.SetKeyName(3, "record-new.png")
        Me.imgReCmgrSmall.Images.SetKeyName(4, "record-find.png")
        Me.imgReCmgrSmall.Images.SetKeyName(5, "record-audit.png")
        Me.imgReCmgrSmall.Images.SetKeyName(6, "blue-circulation.png")
        Me.imgReCmgrSmall.Images.SetKeyName(7, "checkin-out-record-2.png")
        Me.imgReCmgrSmall.Images.SetKeyName(8, "checkouted-record-1.png")
        Me.imgReCmgrSmall.Images.SetKeyName(9, "blue-circulation-audit.png")
        Me.imgReCmgrSmall.Images.SetKeyName(10, "disposition.png")
        Me.imgReCmgrSmall.Images.SetKeyName(11, "create-batch (2).png")
        Me.imgReCmgrSmall.Images.SetKeyName(12, "open-batch.png")
        Me.imgReCmgrSmall.Images.SetKeyName(13, "approved-batch.png")
        Me.imgReCmgrSmall.Images.SetKeyName(14, "rejected-batch.png")
        Me.imgReCmgrSmall.Images.SetKeyName(15, "disposed-batch.png")
        Me.imgReCmgrSmall.Images.SetKeyName(16, "batch-audit.png")
        Me.imgReCmgrSmall.Images.SetKeyName(17, "settings.png")
        Me.imgReCmgrSmall.Images.SetKeyName(18, "retention-schedules.png")
        Me.imgReCmgrSmall.Images.SetKeyName(19, "security-1.png")
        Me.imgReCmgrSmall.Images.SetKeyName(20, "customfields.png")
        Me.imgReCmgrSmall.Images.SetKeyName(21, "hold-types.png")
        Me.imgReCmgrSmall.Images.SetKeyName(22, "blue-circulation-settings.png")
        Me.imgReCmgrSmall.Images.SetKeyName(23, "fiscalyear.png")
        Me.imgReCmgrSmall.Images.SetKeyName(24, "report.png")
        Me.imgReCmgrSmall.Images.SetKeyName(25, "group_1.png")
        Me.imgReCmgrSmall.Images.SetKeyName(26, "user.png")
        Me.imgReCmgrSmall.Images.SetKeyName(27, "binoculars-2.png")
        Me.imgReCmgrSmall.Images.SetKeyName(28, "binoculars-3.png")
        Me.imgReCmgrSmall.Images.SetKeyName(29, "binoculars-4.png")
        Me.imgReCmgrSmall.Images.SetKeyName(30, "checkouted-record.png")
        'grpRecordMgmt
        Me.grpRecordMgmt.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.grpRecordMgmt.Appearance.Options.UseBackColor = True
        Me.grpRecordMgmt.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.grpRecordMgmt.Controls.Add(Me.tcRecordMgmt)
        resources.ApplyResources(Me.grpRecordMgmt, "grpRecordMgmt")
        Me.grpRecordMgmt.Name = "grpRecordMgmt"
        Me.grpRecordMgmt.ShowCaption = False
        'tcRecordMgmt
        resources.ApplyResources(Me.tcRecordMgmt, "tcRecordMgmt")
        Me.tcRecordMgmt.Name = "tcRecordMgmt"
        Me.tcRecordMgmt.SelectedTabPage = Me.tpSearchRecords
        Me.tcRecordMgmt.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpSearchRecords, Me.tpAuditlogRecord, Me.tpCustomFields, Me.tpHoldType, Me.tpCheckOut, Me.tpCirculation, Me.tpFiscalYear, Me.tpSecurity, Me.tpRecordSeries, Me.tpOpenBatch, Me.tpApprovedBatch, Me.tpDisposedBatch, Me.tpCheckoutLog, Me.tpBatchLog, Me.tpNewRecord, Me.tpRejectedBatch})
        Me.tcRecordMgmt.TabStop = False
        'tpSearchRecords
        Me.tpSearchRecords.Controls.Add(Me.pnlSearchRecords)
        Me.tpSearchRecords.Name = "tpSearchRecords"
        resources.ApplyResources(Me.tpSearchRecords, "tpSearchRecords")
        Me.tpSearchRecords.Tag = "SR"
        'pnlSearchRecords
        Me.pnlSearchRecords.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlSearchRecords.Appearance.Options.UseBackColor = True
        Me.pnlSearchRecords.Controls.Add(Me.cmdPrintSearchRecord)
        Me.pnlSearchRecords.Controls.Add(Me.cmdCreateBatch)
        Me.pnlSearchRecords.Controls.Add(Me.cmdCOCIRecord)
        Me.pnlSearchRecords.Controls.Add(Me.cmdEditRecord)
        Me.pnlSearchRecords.Controls.Add(Me.gdRecordsSearch)
        resources.ApplyResources(Me.pnlSearchRecords, "pnlSearchRecords")
        Me.pnlSearchRecords.Name = "pnlSearchRecords"
        'cmdPrintSearchRecord
        resources.ApplyResources(Me.cmdPrintSearchRecord, "cmdPrintSearchRecord")
        Me.cmdPrintSearchRecord.Name = "cmdPrintSearchRecord"
        'cmdCreateBatch
        resources.ApplyResources(Me.cmdCreateBatch, "cmdCreateBatch")
        Me.cmdCreateBatch.Name = "cmdCreateBatch"
        'cmdCOCIRecord
        resources.ApplyResources(Me.cmdCOCIRecord, "cmdCOCIRecord")
        Me.cmdCOCIRecord.Name = "cmdCOCIRecord"
        Me.cmdCOCIRecord.TabStop = False
        'cmdEditRecord
        resources.ApplyResources(Me.cmdEditRecord, "cmdEditRecord")
        Me.cmdEditRecord.Name = "cmdEditRecord"
        'gdRecordsSearch
        resources.ApplyResources(Me.gdRecordsSearch, "gdRecordsSearch")
        Me.gdRecordsSearch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdRecordsSearch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdRecordsSearch.MainView = Me.gvRecordsSearch
        Me.gdRecordsSearch.Name = "gdRecordsSearch"
        Me.gdRecordsSearch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvRecordsSearch})
        'gvRecordsSearch
        Me.gvRecordsSearch.Appearance.GroupRow.BackColor = System.Drawing.Color.Silver
        Me.gvRecordsSearch.Appearance.GroupRow.Options.UseBackColor = True
        Me.gvRecordsSearch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvRecordsSearch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvRecordsSearch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvRecordsSearch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvRecordsSearch.GridControl = Me.gdRecordsSearch
        Me.gvRecordsSearch.Name = "gvRecordsSearch"
        Me.gvRecordsSearch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvRecordsSearch.OptionsBehavior.Editable = False
        Me.gvRecordsSearch.OptionsMenu.EnableColumnMenu = False
        Me.gvRecordsSearch.OptionsMenu.EnableFooterMenu = False
        Me.gvRecordsSearch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvRecordsSearch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvRecordsSearch.OptionsSelection.MultiSelect = True
        Me.gvRecordsSearch.OptionsView.ColumnAutoWidth = False
        Me.gvRecordsSearch.OptionsView.EnableAppearanceOddRow = True
        Me.gvRecordsSearch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvRecordsSearch.OptionsView.ShowIndicator = False
        'tpAuditlogRecord
        Me.tpAuditlogRecord.Controls.Add(Me.pnlRecordLog)
        Me.tpAuditlogRecord.Name = "tpAuditlogRecord"
        resources.ApplyResources(Me.tpAuditlogRecord, "tpAuditlogRecord")
        Me.tpAuditlogRecord.Tag = "AR"
        'pnlRecordLog
        Me.pnlRecordLog.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlRecordLog.Appearance.Options.UseBackColor = True
        Me.pnlRecordLog.Controls.Add(Me.cmdPrintRecordLog)
        Me.pnlRecordLog.Controls.Add(Me.gdRecordLog)
        Me.pnlRecordLog.Controls.Add(Me.pnlSepaceRecordLog)
        Me.pnlRecordLog.Controls.Add(Me.pnlRecordLogTop)
        resources.ApplyResources(Me.pnlRecordLog, "pnlRecordLog")
        Me.pnlRecordLog.Name = "pnlRecordLog"
        'cmdPrintRecordLog
        resources.ApplyResources(Me.cmdPrintRecordLog, "cmdPrintRecordLog")
        Me.cmdPrintRecordLog.Name = "cmdPrintRecordLog"
        'gdRecordLog
        resources.ApplyResources(Me.gdRecordLog, "gdRecordLog")
        Me.gdRecordLog.EmbeddedNavigator.Margin = CType(resources.GetObject("gdRecordLog.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdRecordLog.MainView = Me.gvRecordLog
        Me.gdRecordLog.Name = "gdRecordLog"
        Me.gdRecordLog.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvRecordLog})
        'gvRecordLog
        Me.gvRecordLog.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvRecordLog.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvRecordLog.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvRecordLog.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvRecordLog.GridControl = Me.gdRecordLog
        Me.gvRecordLog.Name = "gvRecordLog"
        Me.gvRecordLog.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvRecordLog.OptionsBehavior.Editable = False
        Me.gvRecordLog.OptionsCustomization.AllowColumnMoving = False
        Me.gvRecordLog.OptionsMenu.EnableColumnMenu = False
        Me.gvRecordLog.OptionsMenu.EnableFooterMenu = False
        Me.gvRecordLog.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvRecordLog.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvRecordLog.OptionsSelection.MultiSelect = True
        Me.gvRecordLog.OptionsView.ColumnAutoWidth = False
        Me.gvRecordLog.OptionsView.EnableAppearanceEvenRow = True
        Me.gvRecordLog.OptionsView.ShowGroupPanel = False
        Me.gvRecordLog.OptionsView.ShowIndicator = False
        'pnlSepaceRecordLog
        Me.pnlSepaceRecordLog.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlSepaceRecordLog.Appearance.Options.UseBackColor = True
        Me.pnlSepaceRecordLog.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.pnlSepaceRecordLog, "pnlSepaceRecordLog")
        Me.pnlSepaceRecordLog.Name = "pnlSepaceRecordLog"
        'pnlRecordLogTop
        Me.pnlRecordLogTop.Controls.Add(Me.CmdShowRecordLog)
        Me.pnlRecordLogTop.Controls.Add(Me.lblDispDateThrough)
        Me.pnlRecordLogTop.Controls.Add(Me.dtEndDateRecordLog)
        Me.pnlRecordLogTop.Controls.Add(Me.dtStartDateRecordLog)
        Me.pnlRecordLogTop.Controls.Add(Me.rdDateRangeRecordLog)
        resources.ApplyResources(Me.pnlRecordLogTop, "pnlRecordLogTop")
        Me.pnlRecordLogTop.Name = "pnlRecordLogTop"
        'CmdShowRecordLog
        resources.ApplyResources(Me.CmdShowRecordLog, "CmdShowRecordLog")
        Me.CmdShowRecordLog.Name = "CmdShowRecordLog"
        'lblDispDateThrough
        Me.lblDispDateThrough.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDispDateThrough.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblDispDateThrough, "lblDispDateThrough")
        Me.lblDispDateThrough.Name = "lblDispDateThrough"
        'dtEndDateRecordLog
        resources.ApplyResources(Me.dtEndDateRecordLog, "dtEndDateRecordLog")
        Me.dtEndDateRecordLog.Name = "dtEndDateRecordLog"
        Me.dtEndDateRecordLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtEndDateRecordLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtEndDateRecordLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'dtStartDateRecordLog
        resources.ApplyResources(Me.dtStartDateRecordLog, "dtStartDateRecordLog")
        Me.dtStartDateRecordLog.Name = "dtStartDateRecordLog"
        Me.dtStartDateRecordLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtStartDateRecordLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtStartDateRecordLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'rdDateRangeRecordLog
        resources.ApplyResources(Me.rdDateRangeRecordLog, "rdDateRangeRecordLog")
        Me.rdDateRangeRecordLog.MenuManager = Me.BarManagerRecordMgr
        Me.rdDateRangeRecordLog.Name = "rdDateRangeRecordLog"
        Me.rdDateRangeRecordLog.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdDateRangeRecordLog.Properties.Appearance.Options.UseBackColor = True
        Me.rdDateRangeRecordLog.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdDateRangeRecordLog.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdDateRangeRecordLog.Properties.Items"), resources.GetString("rdDateRangeRecordLog.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdDateRangeRecordLog.Properties.Items2"), resources.GetString("rdDateRangeRecordLog.Properties.Items3"))})
        'tpCustomFields
        Me.tpCustomFields.Controls.Add(Me.pnlCustomFields)
        Me.tpCustomFields.Name = "tpCustomFields"
        resources.ApplyResources(Me.tpCustomFields, "tpCustomFields")
        Me.tpCustomFields.Tag = "CF"
        'pnlCustomFields
        Me.pnlCustomFields.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlCustomFields.Appearance.Options.UseBackColor = True
        Me.pnlCustomFields.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCustomFields.ContentImage = CType(resources.GetObject("pnlCustomFields.ContentImage"), System.Drawing.Image)
        Me.pnlCustomFields.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlCustomFields.Controls.Add(Me.grpCustomFields)
        resources.ApplyResources(Me.pnlCustomFields, "pnlCustomFields")
        Me.pnlCustomFields.Name = "pnlCustomFields"
        'grpCustomFields
        Me.grpCustomFields.AppearanceCaption.Font = CType(resources.GetObject("grpCustomFields.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpCustomFields.AppearanceCaption.Options.UseFont = True
        Me.grpCustomFields.Controls.Add(Me.cmdCloseCustomField)
        Me.grpCustomFields.Controls.Add(Me.cmdMoveUpCF)
        Me.grpCustomFields.Controls.Add(Me.cmdMoveDownCF)
        Me.grpCustomFields.Controls.Add(Me.cmdNewCF)
        Me.grpCustomFields.Controls.Add(Me.cmdEditCF)
        Me.grpCustomFields.Controls.Add(Me.cmdDeleteCF)
        Me.grpCustomFields.Controls.Add(Me.gdCustomFields)
        resources.ApplyResources(Me.grpCustomFields, "grpCustomFields")
        Me.grpCustomFields.Name = "grpCustomFields"
        'cmdCloseCustomField
        Me.cmdCloseCustomField.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseCustomField, "cmdCloseCustomField")
        Me.cmdCloseCustomField.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseCustomField.Appearance.Options.UseBackColor = True
        Me.cmdCloseCustomField.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseCustomField.ImageOptions.Image = CType(resources.GetObject("cmdCloseCustomField.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseCustomField.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseCustomField.Name = "cmdCloseCustomField"
        'cmdMoveUpCF
        resources.ApplyResources(Me.cmdMoveUpCF, "cmdMoveUpCF")
        Me.cmdMoveUpCF.Name = "cmdMoveUpCF"
        'cmdMoveDownCF
        resources.ApplyResources(Me.cmdMoveDownCF, "cmdMoveDownCF")
        Me.cmdMoveDownCF.Name = "cmdMoveDownCF"
        'cmdNewCF
        resources.ApplyResources(Me.cmdNewCF, "cmdNewCF")
        Me.cmdNewCF.Name = "cmdNewCF"
        'cmdEditCF
        resources.ApplyResources(Me.cmdEditCF, "cmdEditCF")
        Me.cmdEditCF.Name = "cmdEditCF"
        'cmdDeleteCF
        resources.ApplyResources(Me.cmdDeleteCF, "cmdDeleteCF")
        Me.cmdDeleteCF.Name = "cmdDeleteCF"
        'gdCustomFields
        resources.ApplyResources(Me.gdCustomFields, "gdCustomFields")
        Me.gdCustomFields.MainView = Me.gvCustomFields
        Me.gdCustomFields.Name = "gdCustomFields"
        Me.gdCustomFields.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCustomFields, Me.GridView2})
        'gvCustomFields
        Me.gvCustomFields.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvCustomFields.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvCustomFields.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCustomFields.GridControl = Me.gdCustomFields
        Me.gvCustomFields.Name = "gvCustomFields"
        Me.gvCustomFields.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvCustomFields.OptionsCustomization.AllowColumnMoving = False
        Me.gvCustomFields.OptionsCustomization.AllowFilter = False
        Me.gvCustomFields.OptionsCustomization.AllowGroup = False
        Me.gvCustomFields.OptionsMenu.EnableColumnMenu = False
        Me.gvCustomFields.OptionsMenu.EnableFooterMenu = False
        Me.gvCustomFields.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvCustomFields.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCustomFields.OptionsView.ShowGroupPanel = False
        Me.gvCustomFields.OptionsView.ShowIndicator = False
        'GridView2
        Me.GridView2.GridControl = Me.gdCustomFields
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.AllowIncrementalSearch = True
        'tpHoldType
        Me.tpHoldType.Controls.Add(Me.pnlHoldType)
        Me.tpHoldType.Name = "tpHoldType"
        resources.ApplyResources(Me.tpHoldType, "tpHoldType")
        Me.tpHoldType.Tag = "HT"
        'pnlHoldType
        Me.pnlHoldType.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlHoldType.Appearance.Options.UseBackColor = True
        Me.pnlHoldType.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlHoldType.ContentImage = CType(resources.GetObject("pnlHoldType.ContentImage"), System.Drawing.Image)
        Me.pnlHoldType.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlHoldType.Controls.Add(Me.grpHoldType)
        resources.ApplyResources(Me.pnlHoldType, "pnlHoldType")
        Me.pnlHoldType.Name = "pnlHoldType"
        'grpHoldType
        Me.grpHoldType.AppearanceCaption.Font = CType(resources.GetObject("grpHoldType.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpHoldType.AppearanceCaption.Options.UseFont = True
        Me.grpHoldType.Controls.Add(Me.cmdCloseHold)
        Me.grpHoldType.Controls.Add(Me.cmdEditHoldtype)
        Me.grpHoldType.Controls.Add(Me.cmdDeleteHoldtype)
        Me.grpHoldType.Controls.Add(Me.cmdAddHoldtype)
        Me.grpHoldType.Controls.Add(Me.gdHoldType)
        resources.ApplyResources(Me.grpHoldType, "grpHoldType")
        Me.grpHoldType.Name = "grpHoldType"
        'cmdCloseHold
        Me.cmdCloseHold.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseHold, "cmdCloseHold")
        Me.cmdCloseHold.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseHold.Appearance.Options.UseBackColor = True
        Me.cmdCloseHold.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseHold.ImageOptions.Image = CType(resources.GetObject("cmdCloseHold.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseHold.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseHold.Name = "cmdCloseHold"
        'cmdEditHoldtype
        resources.ApplyResources(Me.cmdEditHoldtype, "cmdEditHoldtype")
        Me.cmdEditHoldtype.Name = "cmdEditHoldtype"
        'cmdDeleteHoldtype
        resources.ApplyResources(Me.cmdDeleteHoldtype, "cmdDeleteHoldtype")
        Me.cmdDeleteHoldtype.Name = "cmdDeleteHoldtype"
        'cmdAddHoldtype
        resources.ApplyResources(Me.cmdAddHoldtype, "cmdAddHoldtype")
        Me.cmdAddHoldtype.Name = "cmdAddHoldtype"
        Me.cmdAddHoldtype.Tag = "ADD"
        'gdHoldType
        resources.ApplyResources(Me.gdHoldType, "gdHoldType")
        Me.gdHoldType.MainView = Me.gvHoldType
        Me.gdHoldType.Name = "gdHoldType"
        Me.gdHoldType.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit2})
        Me.gdHoldType.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvHoldType})
        'gvHoldType
        Me.gvHoldType.GridControl = Me.gdHoldType
        Me.gvHoldType.Name = "gvHoldType"
        Me.gvHoldType.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvHoldType.OptionsBehavior.Editable = False
        Me.gvHoldType.OptionsCustomization.AllowColumnMoving = False
        Me.gvHoldType.OptionsCustomization.AllowColumnResizing = False
        Me.gvHoldType.OptionsCustomization.AllowFilter = False
        Me.gvHoldType.OptionsCustomization.AllowGroup = False
        Me.gvHoldType.OptionsMenu.EnableColumnMenu = False
        Me.gvHoldType.OptionsMenu.EnableFooterMenu = False
        Me.gvHoldType.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvHoldType.OptionsView.ShowColumnHeaders = False
        Me.gvHoldType.OptionsView.ShowGroupPanel = False
        Me.gvHoldType.OptionsView.ShowIndicator = False
        'RepositoryItemDateEdit2
        resources.ApplyResources(Me.RepositoryItemDateEdit2, "RepositoryItemDateEdit2")
        Me.RepositoryItemDateEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemDateEdit2.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemDateEdit2.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemDateEdit2.DisplayFormat.FormatString = "MMMM dd"
        Me.RepositoryItemDateEdit2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.RepositoryItemDateEdit2.EditFormat.FormatString = "M"
        Me.RepositoryItemDateEdit2.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.RepositoryItemDateEdit2.Mask.EditMask = resources.GetString("RepositoryItemDateEdit2.Mask.EditMask")
        Me.RepositoryItemDateEdit2.Name = "RepositoryItemDateEdit2"
        'tpCheckOut
        Me.tpCheckOut.Controls.Add(Me.pnlCORecord)
        Me.tpCheckOut.Name = "tpCheckOut"
        resources.ApplyResources(Me.tpCheckOut, "tpCheckOut")
        Me.tpCheckOut.Tag = "CO"
        'pnlCORecord
        Me.pnlCORecord.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlCORecord.Appearance.Options.UseBackColor = True
        Me.pnlCORecord.Controls.Add(Me.cmdPrintCheckoutRecords)
        Me.pnlCORecord.Controls.Add(Me.cmdCheckin)
        Me.pnlCORecord.Controls.Add(Me.gdCORecord)
        resources.ApplyResources(Me.pnlCORecord, "pnlCORecord")
        Me.pnlCORecord.Name = "pnlCORecord"
        'cmdPrintCheckoutRecords
        resources.ApplyResources(Me.cmdPrintCheckoutRecords, "cmdPrintCheckoutRecords")
        Me.cmdPrintCheckoutRecords.Name = "cmdPrintCheckoutRecords"
        'cmdCheckin
        resources.ApplyResources(Me.cmdCheckin, "cmdCheckin")
        Me.cmdCheckin.Name = "cmdCheckin"
        'gdCORecord
        resources.ApplyResources(Me.gdCORecord, "gdCORecord")
        Me.gdCORecord.EmbeddedNavigator.Margin = CType(resources.GetObject("gdCORecord.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdCORecord.MainView = Me.gvCORecord
        Me.gdCORecord.Name = "gdCORecord"
        Me.gdCORecord.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCORecord})
        'gvCORecord
        Me.gvCORecord.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvCORecord.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvCORecord.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCORecord.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvCORecord.GridControl = Me.gdCORecord
        Me.gvCORecord.Name = "gvCORecord"
        Me.gvCORecord.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvCORecord.OptionsBehavior.Editable = False
        Me.gvCORecord.OptionsCustomization.AllowColumnMoving = False
        Me.gvCORecord.OptionsMenu.EnableColumnMenu = False
        Me.gvCORecord.OptionsMenu.EnableFooterMenu = False
        Me.gvCORecord.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvCORecord.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCORecord.OptionsSelection.MultiSelect = True
        Me.gvCORecord.OptionsView.ColumnAutoWidth = False
        Me.gvCORecord.OptionsView.EnableAppearanceOddRow = True
        Me.gvCORecord.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvCORecord.OptionsView.ShowGroupPanel = False
        Me.gvCORecord.OptionsView.ShowIndicator = False
        'tpCirculation
        Me.tpCirculation.Controls.Add(Me.pnlCirculation)
        Me.tpCirculation.Name = "tpCirculation"
        resources.ApplyResources(Me.tpCirculation, "tpCirculation")
        Me.tpCirculation.Tag = "CL"
        'pnlCirculation
        Me.pnlCirculation.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlCirculation.Appearance.Options.UseBackColor = True
        Me.pnlCirculation.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCirculation.ContentImage = CType(resources.GetObject("pnlCirculation.ContentImage"), System.Drawing.Image)
        Me.pnlCirculation.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlCirculation.Controls.Add(Me.grpCirculation)
        resources.ApplyResources(Me.pnlCirculation, "pnlCirculation")
        Me.pnlCirculation.Name = "pnlCirculation"
        'grpCirculation
        Me.grpCirculation.AppearanceCaption.Font = CType(resources.GetObject("grpCirculation.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpCirculation.AppearanceCaption.Options.UseFont = True
        Me.grpCirculation.Controls.Add(Me.grpCirculatationSe)
        Me.grpCirculation.Controls.Add(Me.cmdCloseCirculation)
        Me.grpCirculation.Controls.Add(Me.gdCOUsers)
        Me.grpCirculation.Controls.Add(Me.cmdAddCOUser)
        Me.grpCirculation.Controls.Add(Me.cmdDeleteCOUser)
        Me.grpCirculation.Controls.Add(Me.cmdEditCOUser)
        resources.ApplyResources(Me.grpCirculation, "grpCirculation")
        Me.grpCirculation.Name = "grpCirculation"
        'grpCirculatationSe
        Me.grpCirculatationSe.Controls.Add(Me.pnlCOUserSettings)
        resources.ApplyResources(Me.grpCirculatationSe, "grpCirculatationSe")
        Me.grpCirculatationSe.Name = "grpCirculatationSe"
        'pnlCOUserSettings
        Me.pnlCOUserSettings.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCOUserSettings.Controls.Add(Me.cmdEmailTemplate)
        Me.pnlCOUserSettings.Controls.Add(Me.LabelControl1)
        Me.pnlCOUserSettings.Controls.Add(Me.lblDefaultDuetime)
        Me.pnlCOUserSettings.Controls.Add(Me.lblDefaultRem)
        Me.pnlCOUserSettings.Controls.Add(Me.spnCOEmailReminder)
        Me.pnlCOUserSettings.Controls.Add(Me.chkCOEmailReminder)
        Me.pnlCOUserSettings.Controls.Add(Me.spnCODueTime)
        resources.ApplyResources(Me.pnlCOUserSettings, "pnlCOUserSettings")
        Me.pnlCOUserSettings.Name = "pnlCOUserSettings"
        'cmdEmailTemplate
        resources.ApplyResources(Me.cmdEmailTemplate, "cmdEmailTemplate")
        Me.cmdEmailTemplate.Name = "cmdEmailTemplate"
        'LabelControl1
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        'lblDefaultDuetime
        resources.ApplyResources(Me.lblDefaultDuetime, "lblDefaultDuetime")
        Me.lblDefaultDuetime.Name = "lblDefaultDuetime"
        'lblDefaultRem
        resources.ApplyResources(Me.lblDefaultRem, "lblDefaultRem")
        Me.lblDefaultRem.Name = "lblDefaultRem"
        'spnCOEmailReminder
        resources.ApplyResources(Me.spnCOEmailReminder, "spnCOEmailReminder")
        Me.spnCOEmailReminder.Name = "spnCOEmailReminder"
        Me.spnCOEmailReminder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spnCOEmailReminder.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnCOEmailReminder.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnCOEmailReminder.Properties.Mask.EditMask = resources.GetString("spnCOEmailReminder.Properties.Mask.EditMask")
        Me.spnCOEmailReminder.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        'chkCOEmailReminder
        resources.ApplyResources(Me.chkCOEmailReminder, "chkCOEmailReminder")
        Me.chkCOEmailReminder.Name = "chkCOEmailReminder"
        Me.chkCOEmailReminder.Properties.Caption = resources.GetString("chkCOEmailReminder.Properties.Caption")
        'spnCODueTime
        resources.ApplyResources(Me.spnCODueTime, "spnCODueTime")
        Me.spnCODueTime.Name = "spnCODueTime"
        Me.spnCODueTime.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spnCODueTime.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnCODueTime.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnCODueTime.Properties.Mask.EditMask = resources.GetString("spnCODueTime.Properties.Mask.EditMask")
        Me.spnCODueTime.Properties.MaxValue = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.spnCODueTime.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        'cmdCloseCirculation
        Me.cmdCloseCirculation.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseCirculation, "cmdCloseCirculation")
        Me.cmdCloseCirculation.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseCirculation.Appearance.Options.UseBackColor = True
        Me.cmdCloseCirculation.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseCirculation.ImageOptions.Image = CType(resources.GetObject("cmdCloseCirculation.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseCirculation.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseCirculation.Name = "cmdCloseCirculation"
        'gdCOUsers
        resources.ApplyResources(Me.gdCOUsers, "gdCOUsers")
        Me.gdCOUsers.MainView = Me.gvCOUsers
        Me.gdCOUsers.Name = "gdCOUsers"
        Me.gdCOUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCOUsers})
        'gvCOUsers
        Me.gvCOUsers.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvCOUsers.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvCOUsers.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCOUsers.GridControl = Me.gdCOUsers
        Me.gvCOUsers.Name = "gvCOUsers"
        Me.gvCOUsers.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvCOUsers.OptionsBehavior.Editable = False
        Me.gvCOUsers.OptionsCustomization.AllowColumnMoving = False
        Me.gvCOUsers.OptionsCustomization.AllowFilter = False
        Me.gvCOUsers.OptionsCustomization.AllowGroup = False
        Me.gvCOUsers.OptionsMenu.EnableColumnMenu = False
        Me.gvCOUsers.OptionsMenu.EnableFooterMenu = False
        Me.gvCOUsers.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvCOUsers.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCOUsers.OptionsView.ShowGroupPanel = False
        Me.gvCOUsers.OptionsView.ShowIndicator = False
        'cmdAddCOUser
        resources.ApplyResources(Me.cmdAddCOUser, "cmdAddCOUser")
        Me.cmdAddCOUser.Name = "cmdAddCOUser"
        'cmdDeleteCOUser
        resources.ApplyResources(Me.cmdDeleteCOUser, "cmdDeleteCOUser")
        Me.cmdDeleteCOUser.Name = "cmdDeleteCOUser"
        'cmdEditCOUser
        resources.ApplyResources(Me.cmdEditCOUser, "cmdEditCOUser")
        Me.cmdEditCOUser.Name = "cmdEditCOUser"
        'tpFiscalYear
        Me.tpFiscalYear.Controls.Add(Me.pnlFiscalYear)
        Me.tpFiscalYear.Name = "tpFiscalYear"
        resources.ApplyResources(Me.tpFiscalYear, "tpFiscalYear")
        Me.tpFiscalYear.Tag = "FY"
        'pnlFiscalYear
        Me.pnlFiscalYear.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlFiscalYear.Appearance.Options.UseBackColor = True
        Me.pnlFiscalYear.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFiscalYear.ContentImage = CType(resources.GetObject("pnlFiscalYear.ContentImage"), System.Drawing.Image)
        Me.pnlFiscalYear.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlFiscalYear.Controls.Add(Me.grpFiscalYear)
        resources.ApplyResources(Me.pnlFiscalYear, "pnlFiscalYear")
        Me.pnlFiscalYear.Name = "pnlFiscalYear"
        'grpFiscalYear
        Me.grpFiscalYear.AppearanceCaption.Font = CType(resources.GetObject("grpFiscalYear.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpFiscalYear.AppearanceCaption.Options.UseFont = True
        Me.grpFiscalYear.Controls.Add(Me.cmdCloseFY)
        Me.grpFiscalYear.Controls.Add(Me.cmdEditFY)
        Me.grpFiscalYear.Controls.Add(Me.cmdDeleteFY)
        Me.grpFiscalYear.Controls.Add(Me.cmdAddFY)
        Me.grpFiscalYear.Controls.Add(Me.gdYearDefinition)
        resources.ApplyResources(Me.grpFiscalYear, "grpFiscalYear")
        Me.grpFiscalYear.Name = "grpFiscalYear"
        'cmdCloseFY
        Me.cmdCloseFY.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseFY, "cmdCloseFY")
        Me.cmdCloseFY.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseFY.Appearance.Options.UseBackColor = True
        Me.cmdCloseFY.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseFY.ImageOptions.Image = CType(resources.GetObject("cmdCloseFY.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseFY.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseFY.Name = "cmdCloseFY"
        'cmdEditFY
        resources.ApplyResources(Me.cmdEditFY, "cmdEditFY")
        Me.cmdEditFY.Name = "cmdEditFY"
        'cmdDeleteFY
        resources.ApplyResources(Me.cmdDeleteFY, "cmdDeleteFY")
        Me.cmdDeleteFY.Name = "cmdDeleteFY"
        'cmdAddFY
        resources.ApplyResources(Me.cmdAddFY, "cmdAddFY")
        Me.cmdAddFY.Name = "cmdAddFY"
        Me.cmdAddFY.Tag = "ADD"
        'gdYearDefinition
        resources.ApplyResources(Me.gdYearDefinition, "gdYearDefinition")
        Me.gdYearDefinition.MainView = Me.gvYearDefinition
        Me.gdYearDefinition.Name = "gdYearDefinition"
        Me.gdYearDefinition.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemDateEdit1})
        Me.gdYearDefinition.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvYearDefinition})
        'gvYearDefinition
        Me.gvYearDefinition.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvYearDefinition.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvYearDefinition.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvYearDefinition.GridControl = Me.gdYearDefinition
        Me.gvYearDefinition.Name = "gvYearDefinition"
        Me.gvYearDefinition.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvYearDefinition.OptionsBehavior.Editable = False
        Me.gvYearDefinition.OptionsCustomization.AllowColumnMoving = False
        Me.gvYearDefinition.OptionsCustomization.AllowColumnResizing = False
        Me.gvYearDefinition.OptionsCustomization.AllowFilter = False
        Me.gvYearDefinition.OptionsCustomization.AllowGroup = False
        Me.gvYearDefinition.OptionsMenu.EnableColumnMenu = False
        Me.gvYearDefinition.OptionsMenu.EnableFooterMenu = False
        Me.gvYearDefinition.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvYearDefinition.OptionsView.ShowGroupPanel = False
        Me.gvYearDefinition.OptionsView.ShowIndicator = False
        'RepositoryItemDateEdit1
        resources.ApplyResources(Me.RepositoryItemDateEdit1, "RepositoryItemDateEdit1")
        Me.RepositoryItemDateEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemDateEdit1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemDateEdit1.DisplayFormat.FormatString = "MMMM dd"
        Me.RepositoryItemDateEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.RepositoryItemDateEdit1.EditFormat.FormatString = "M"
        Me.RepositoryItemDateEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.RepositoryItemDateEdit1.Mask.EditMask = resources.GetString("RepositoryItemDateEdit1.Mask.EditMask")
        Me.RepositoryItemDateEdit1.Name = "RepositoryItemDateEdit1"
        'tpSecurity
        Me.tpSecurity.Controls.Add(Me.pnlSecurity)
        Me.tpSecurity.Name = "tpSecurity"
        resources.ApplyResources(Me.tpSecurity, "tpSecurity")
        Me.tpSecurity.Tag = "SC"
        'pnlSecurity
        Me.pnlSecurity.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlSecurity.Appearance.Options.UseBackColor = True
        Me.pnlSecurity.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlSecurity.ContentImage = CType(resources.GetObject("pnlSecurity.ContentImage"), System.Drawing.Image)
        Me.pnlSecurity.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlSecurity.Controls.Add(Me.grpSecurity)
        resources.ApplyResources(Me.pnlSecurity, "pnlSecurity")
        Me.pnlSecurity.Name = "pnlSecurity"
        'grpSecurity
        Me.grpSecurity.AppearanceCaption.Font = CType(resources.GetObject("grpSecurity.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpSecurity.AppearanceCaption.Options.UseFont = True
        Me.grpSecurity.Controls.Add(Me.LabelControl4)
        Me.grpSecurity.Controls.Add(Me.cmdCloseSecurity)
        Me.grpSecurity.Controls.Add(Me.cmdEditRTNSecurity)
        Me.grpSecurity.Controls.Add(Me.cmdAddRTNSecurity)
        Me.grpSecurity.Controls.Add(Me.cmdRemoveRTNSecurity)
        Me.grpSecurity.Controls.Add(Me.gdRTNRight)
        resources.ApplyResources(Me.grpSecurity, "grpSecurity")
        Me.grpSecurity.Name = "grpSecurity"
        'LabelControl4
        Me.LabelControl4.Appearance.Font = CType(resources.GetObject("LabelControl4.Appearance.Font"), System.Drawing.Font)
        Me.LabelControl4.Appearance.Options.UseFont = True
        Me.LabelControl4.Appearance.Options.UseTextOptions = True
        Me.LabelControl4.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.LabelControl4.AutoEllipsis = True
        resources.ApplyResources(Me.LabelControl4, "LabelControl4")
        Me.LabelControl4.Name = "LabelControl4"
        'cmdCloseSecurity
        Me.cmdCloseSecurity.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseSecurity, "cmdCloseSecurity")
        Me.cmdCloseSecurity.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseSecurity.Appearance.Options.UseBackColor = True
        Me.cmdCloseSecurity.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseSecurity.ImageOptions.Image = CType(resources.GetObject("cmdCloseSecurity.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseSecurity.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseSecurity.Name = "cmdCloseSecurity"
        'cmdEditRTNSecurity
        resources.ApplyResources(Me.cmdEditRTNSecurity, "cmdEditRTNSecurity")
        Me.cmdEditRTNSecurity.Name = "cmdEditRTNSecurity"
        'cmdAddRTNSecurity
        Me.cmdAddRTNSecurity.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleLeft
        resources.ApplyResources(Me.cmdAddRTNSecurity, "cmdAddRTNSecurity")
        Me.cmdAddRTNSecurity.Name = "cmdAddRTNSecurity"
        'cmdRemoveRTNSecurity
        resources.ApplyResources(Me.cmdRemoveRTNSecurity, "cmdRemoveRTNSecurity")
        Me.cmdRemoveRTNSecurity.Name = "cmdRemoveRTNSecurity"
        'gdRTNRight
        resources.ApplyResources(Me.gdRTNRight, "gdRTNRight")
        Me.gdRTNRight.EmbeddedNavigator.Margin = CType(resources.GetObject("gdRTNRight.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdRTNRight.MainView = Me.gvRTNRight
        Me.gdRTNRight.Name = "gdRTNRight"
        Me.gdRTNRight.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvRTNRight})
        'gvRTNRight
        Me.gvRTNRight.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvRTNRight.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvRTNRight.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvRTNRight.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvRTNRight.GridControl = Me.gdRTNRight
        Me.gvRTNRight.Name = "gvRTNRight"
        Me.gvRTNRight.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvRTNRight.OptionsBehavior.Editable = False
        Me.gvRTNRight.OptionsCustomization.AllowColumnMoving = False
        Me.gvRTNRight.OptionsCustomization.AllowFilter = False
        Me.gvRTNRight.OptionsMenu.EnableColumnMenu = False
        Me.gvRTNRight.OptionsMenu.EnableFooterMenu = False
        Me.gvRTNRight.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvRTNRight.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvRTNRight.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvRTNRight.OptionsView.ShowGroupPanel = False
        Me.gvRTNRight.OptionsView.ShowIndicator = False
        'tpRecordSeries
        Me.tpRecordSeries.Controls.Add(Me.pnlRecordSeries)
        Me.tpRecordSeries.Name = "tpRecordSeries"
        resources.ApplyResources(Me.tpRecordSeries, "tpRecordSeries")
        Me.tpRecordSeries.Tag = "RS"
        'pnlRecordSeries
        Me.pnlRecordSeries.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlRecordSeries.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.pnlRecordSeries, "pnlRecordSeries")
        Me.pnlRecordSeries.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlRecordSeries.ContentImage = CType(resources.GetObject("pnlRecordSeries.ContentImage"), System.Drawing.Image)
        Me.pnlRecordSeries.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlRecordSeries.Controls.Add(Me.grpRecordSeries)
        Me.pnlRecordSeries.Name = "pnlRecordSeries"
        'grpRecordSeries
        Me.grpRecordSeries.AppearanceCaption.Font = CType(resources.GetObject("grpRecordSeries.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpRecordSeries.AppearanceCaption.Options.UseFont = True
        resources.ApplyResources(Me.grpRecordSeries, "grpRecordSeries")
        Me.grpRecordSeries.Controls.Add(Me.cmdCloseRecordSeries)
        Me.grpRecordSeries.Controls.Add(Me.CmdNewRecordSeriesRoot)
        Me.grpRecordSeries.Controls.Add(Me.cmdEditDeleteSeries)
        Me.grpRecordSeries.Controls.Add(Me.cmdEditRecordSeries)
        Me.grpRecordSeries.Controls.Add(Me.CmdNewRecordSeries)
        Me.grpRecordSeries.Controls.Add(Me.trvRecordSeries)
        Me.grpRecordSeries.Name = "grpRecordSeries"
        'cmdCloseRecordSeries
        Me.cmdCloseRecordSeries.AllowFocus = False
        resources.ApplyResources(Me.cmdCloseRecordSeries, "cmdCloseRecordSeries")
        Me.cmdCloseRecordSeries.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdCloseRecordSeries.Appearance.Options.UseBackColor = True
        Me.cmdCloseRecordSeries.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cmdCloseRecordSeries.ImageOptions.Image = CType(resources.GetObject("cmdCloseRecordSeries.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdCloseRecordSeries.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.cmdCloseRecordSeries.Name = "cmdCloseRecordSeries"
        'CmdNewRecordSeriesRoot
        resources.ApplyResources(Me.CmdNewRecordSeriesRoot, "CmdNewRecordSeriesRoot")
        Me.CmdNewRecordSeriesRoot.AutoWidthInLayoutControl = True
        Me.CmdNewRecordSeriesRoot.Name = "CmdNewRecordSeriesRoot"
        Me.CmdNewRecordSeriesRoot.Tag = ""
        'cmdEditDeleteSeries
        resources.ApplyResources(Me.cmdEditDeleteSeries, "cmdEditDeleteSeries")
        Me.cmdEditDeleteSeries.AutoWidthInLayoutControl = True
        Me.cmdEditDeleteSeries.Name = "cmdEditDeleteSeries"
        'cmdEditRecordSeries
        resources.ApplyResources(Me.cmdEditRecordSeries, "cmdEditRecordSeries")
        Me.cmdEditRecordSeries.AutoWidthInLayoutControl = True
        Me.cmdEditRecordSeries.Name = "cmdEditRecordSeries"
        'CmdNewRecordSeries
        resources.ApplyResources(Me.CmdNewRecordSeries, "CmdNewRecordSeries")
        Me.CmdNewRecordSeries.AutoWidthInLayoutControl = True
        Me.CmdNewRecordSeries.Name = "CmdNewRecordSeries"
        Me.CmdNewRecordSeries.Tag = ""
        'trvRecordSeries
        Me.trvRecordSeries.Appearance.HeaderPanel.Font = CType(resources.GetObject("trvRecordSeries.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.trvRecordSeries.Appearance.HeaderPanel.Options.UseFont = True
        resources.ApplyResources(Me.trvRecordSeries, "trvRecordSeries")
        Me.trvRecordSeries.Name = "trvRecordSeries"
        Me.trvRecordSeries.OptionsBehavior.AutoNodeHeight = False
        Me.trvRecordSeries.OptionsBehavior.Editable = False
        Me.trvRecordSeries.OptionsFind.AllowIncrementalSearch = True
        Me.trvRecordSeries.OptionsMenu.EnableColumnMenu = False
        Me.trvRecordSeries.OptionsMenu.EnableFooterMenu = False
        Me.trvRecordSeries.OptionsSelection.InvertSelection = True
        Me.trvRecordSeries.OptionsView.AutoWidth = False
        Me.trvRecordSeries.OptionsView.ShowIndicator = False
        'tpOpenBatch
        Me.tpOpenBatch.Controls.Add(Me.pnlOpenBatch)
        Me.tpOpenBatch.Name = "tpOpenBatch"
        resources.ApplyResources(Me.tpOpenBatch, "tpOpenBatch")
        Me.tpOpenBatch.Tag = "OB"
        'pnlOpenBatch
        Me.pnlOpenBatch.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlOpenBatch.Appearance.Options.UseBackColor = True
        Me.pnlOpenBatch.Controls.Add(Me.cmdViewOpenBatch)
        Me.pnlOpenBatch.Controls.Add(Me.gdOpenBatch)
        resources.ApplyResources(Me.pnlOpenBatch, "pnlOpenBatch")
        Me.pnlOpenBatch.Name = "pnlOpenBatch"
        'cmdViewOpenBatch
        resources.ApplyResources(Me.cmdViewOpenBatch, "cmdViewOpenBatch")
        Me.cmdViewOpenBatch.Name = "cmdViewOpenBatch"
        'gdOpenBatch
        resources.ApplyResources(Me.gdOpenBatch, "gdOpenBatch")
        Me.gdOpenBatch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdOpenBatch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdOpenBatch.MainView = Me.gvOpenBatch
        Me.gdOpenBatch.Name = "gdOpenBatch"
        Me.gdOpenBatch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvOpenBatch})
        'gvOpenBatch
        Me.gvOpenBatch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvOpenBatch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvOpenBatch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvOpenBatch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvOpenBatch.GridControl = Me.gdOpenBatch
        Me.gvOpenBatch.Name = "gvOpenBatch"
        Me.gvOpenBatch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvOpenBatch.OptionsBehavior.Editable = False
        Me.gvOpenBatch.OptionsCustomization.AllowColumnMoving = False
        Me.gvOpenBatch.OptionsMenu.EnableColumnMenu = False
        Me.gvOpenBatch.OptionsMenu.EnableFooterMenu = False
        Me.gvOpenBatch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvOpenBatch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvOpenBatch.OptionsView.ColumnAutoWidth = False
        Me.gvOpenBatch.OptionsView.EnableAppearanceEvenRow = True
        Me.gvOpenBatch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvOpenBatch.OptionsView.ShowGroupPanel = False
        Me.gvOpenBatch.OptionsView.ShowIndicator = False
        'tpApprovedBatch
        Me.tpApprovedBatch.Controls.Add(Me.pnlApprovedBatch)
        Me.tpApprovedBatch.Name = "tpApprovedBatch"
        resources.ApplyResources(Me.tpApprovedBatch, "tpApprovedBatch")
        Me.tpApprovedBatch.Tag = "AB"
        'pnlApprovedBatch
        Me.pnlApprovedBatch.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        Me.pnlApprovedBatch.Controls.Add(Me.cmdViewApprovedBatch)
        Me.pnlApprovedBatch.Controls.Add(Me.gdApprovedBatch)
        resources.ApplyResources(Me.pnlApprovedBatch, "pnlApprovedBatch")
        Me.pnlApprovedBatch.Name = "pnlApprovedBatch"
        'cmdViewApprovedBatch
        resources.ApplyResources(Me.cmdViewApprovedBatch, "cmdViewApprovedBatch")
        Me.cmdViewApprovedBatch.Name = "cmdViewApprovedBatch"
        'gdApprovedBatch
        resources.ApplyResources(Me.gdApprovedBatch, "gdApprovedBatch")
        Me.gdApprovedBatch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdApprovedBatch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdApprovedBatch.MainView = Me.gvApprovedBatch
        Me.gdApprovedBatch.Name = "gdApprovedBatch"
        Me.gdApprovedBatch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvApprovedBatch})
        'gvApprovedBatch
        Me.gvApprovedBatch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvApprovedBatch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvApprovedBatch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvApprovedBatch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvApprovedBatch.GridControl = Me.gdApprovedBatch
        Me.gvApprovedBatch.Name = "gvApprovedBatch"
        Me.gvApprovedBatch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvApprovedBatch.OptionsBehavior.Editable = False
        Me.gvApprovedBatch.OptionsCustomization.AllowColumnMoving = False
        Me.gvApprovedBatch.OptionsMenu.EnableColumnMenu = False
        Me.gvApprovedBatch.OptionsMenu.EnableFooterMenu = False
        Me.gvApprovedBatch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvApprovedBatch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvApprovedBatch.OptionsView.ColumnAutoWidth = False
        Me.gvApprovedBatch.OptionsView.EnableAppearanceEvenRow = True
        Me.gvApprovedBatch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvApprovedBatch.OptionsView.ShowGroupPanel = False
        Me.gvApprovedBatch.OptionsView.ShowIndicator = False
        'tpDisposedBatch
        Me.tpDisposedBatch.Controls.Add(Me.pnlDestroyedBatch)
        Me.tpDisposedBatch.Name = "tpDisposedBatch"
        resources.ApplyResources(Me.tpDisposedBatch, "tpDisposedBatch")
        Me.tpDisposedBatch.Tag = "DB"
        'pnlDestroyedBatch
        Me.pnlDestroyedBatch.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlDestroyedBatch.Appearance.Options.UseBackColor = True
        Me.pnlDestroyedBatch.Controls.Add(Me.cmdViewDisposedBatch)
        Me.pnlDestroyedBatch.Controls.Add(Me.gdDisposedBatch)
        resources.ApplyResources(Me.pnlDestroyedBatch, "pnlDestroyedBatch")
        Me.pnlDestroyedBatch.Name = "pnlDestroyedBatch"
        'cmdViewDisposedBatch
        resources.ApplyResources(Me.cmdViewDisposedBatch, "cmdViewDisposedBatch")
        Me.cmdViewDisposedBatch.Name = "cmdViewDisposedBatch"
        'gdDisposedBatch
        resources.ApplyResources(Me.gdDisposedBatch, "gdDisposedBatch")
        Me.gdDisposedBatch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdDisposedBatch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdDisposedBatch.MainView = Me.gvDisposedBatch
        Me.gdDisposedBatch.Name = "gdDisposedBatch"
        Me.gdDisposedBatch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDisposedBatch})
        'gvDisposedBatch
        Me.gvDisposedBatch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvDisposedBatch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvDisposedBatch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvDisposedBatch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvDisposedBatch.GridControl = Me.gdDisposedBatch
        Me.gvDisposedBatch.Name = "gvDisposedBatch"
        Me.gvDisposedBatch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvDisposedBatch.OptionsBehavior.Editable = False
        Me.gvDisposedBatch.OptionsCustomization.AllowColumnMoving = False
        Me.gvDisposedBatch.OptionsMenu.EnableColumnMenu = False
        Me.gvDisposedBatch.OptionsMenu.EnableFooterMenu = False
        Me.gvDisposedBatch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvDisposedBatch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvDisposedBatch.OptionsView.AutoCalcPreviewLineCount = True
        Me.gvDisposedBatch.OptionsView.ColumnAutoWidth = False
        Me.gvDisposedBatch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvDisposedBatch.OptionsView.ShowGroupPanel = False
        Me.gvDisposedBatch.OptionsView.ShowIndicator = False
        'tpCheckoutLog
        Me.tpCheckoutLog.Controls.Add(Me.pnlCOLog)
        Me.tpCheckoutLog.Name = "tpCheckoutLog"
        resources.ApplyResources(Me.tpCheckoutLog, "tpCheckoutLog")
        Me.tpCheckoutLog.Tag = "CL"
        'pnlCOLog
        Me.pnlCOLog.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlCOLog.Appearance.Options.UseBackColor = True
        Me.pnlCOLog.Controls.Add(Me.cmdPrintCOLog)
        Me.pnlCOLog.Controls.Add(Me.gdCOlog)
        Me.pnlCOLog.Controls.Add(Me.pnlSpaceCheckOutLog)
        Me.pnlCOLog.Controls.Add(Me.pnlCheckOutLog)
        resources.ApplyResources(Me.pnlCOLog, "pnlCOLog")
        Me.pnlCOLog.Name = "pnlCOLog"
        'cmdPrintCOLog
        resources.ApplyResources(Me.cmdPrintCOLog, "cmdPrintCOLog")
        Me.cmdPrintCOLog.Name = "cmdPrintCOLog"
        'gdCOlog
        resources.ApplyResources(Me.gdCOlog, "gdCOlog")
        Me.gdCOlog.EmbeddedNavigator.Margin = CType(resources.GetObject("gdCOlog.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdCOlog.MainView = Me.gvCOLog
        Me.gdCOlog.Name = "gdCOlog"
        Me.gdCOlog.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCOLog})
        'gvCOLog
        Me.gvCOLog.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvCOLog.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvCOLog.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCOLog.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvCOLog.GridControl = Me.gdCOlog
        Me.gvCOLog.Name = "gvCOLog"
        Me.gvCOLog.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvCOLog.OptionsBehavior.Editable = False
        Me.gvCOLog.OptionsCustomization.AllowColumnMoving = False
        Me.gvCOLog.OptionsMenu.EnableColumnMenu = False
        Me.gvCOLog.OptionsMenu.EnableFooterMenu = False
        Me.gvCOLog.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvCOLog.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCOLog.OptionsView.ColumnAutoWidth = False
        Me.gvCOLog.OptionsView.EnableAppearanceEvenRow = True
        Me.gvCOLog.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvCOLog.OptionsView.ShowGroupPanel = False
        Me.gvCOLog.OptionsView.ShowIndicator = False
        'pnlSpaceCheckOutLog
        Me.pnlSpaceCheckOutLog.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlSpaceCheckOutLog.Appearance.Options.UseBackColor = True
        Me.pnlSpaceCheckOutLog.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.pnlSpaceCheckOutLog, "pnlSpaceCheckOutLog")
        Me.pnlSpaceCheckOutLog.Name = "pnlSpaceCheckOutLog"
        'pnlCheckOutLog
        Me.pnlCheckOutLog.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlCheckOutLog.Appearance.Options.UseBackColor = True
        Me.pnlCheckOutLog.Controls.Add(Me.cmdShowCheckoutLog)
        Me.pnlCheckOutLog.Controls.Add(Me.LabelControl2)
        Me.pnlCheckOutLog.Controls.Add(Me.dtEndDateCheckOutLog)
        Me.pnlCheckOutLog.Controls.Add(Me.dtStartDateCheckOutLog)
        Me.pnlCheckOutLog.Controls.Add(Me.rdCheckoutLog)
        resources.ApplyResources(Me.pnlCheckOutLog, "pnlCheckOutLog")
        Me.pnlCheckOutLog.Name = "pnlCheckOutLog"
        'cmdShowCheckoutLog
        resources.ApplyResources(Me.cmdShowCheckoutLog, "cmdShowCheckoutLog")
        Me.cmdShowCheckoutLog.Name = "cmdShowCheckoutLog"
        'LabelControl2
        Me.LabelControl2.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl2.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        'dtEndDateCheckOutLog
        resources.ApplyResources(Me.dtEndDateCheckOutLog, "dtEndDateCheckOutLog")
        Me.dtEndDateCheckOutLog.Name = "dtEndDateCheckOutLog"
        Me.dtEndDateCheckOutLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtEndDateCheckOutLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtEndDateCheckOutLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'dtStartDateCheckOutLog
        resources.ApplyResources(Me.dtStartDateCheckOutLog, "dtStartDateCheckOutLog")
        Me.dtStartDateCheckOutLog.Name = "dtStartDateCheckOutLog"
        Me.dtStartDateCheckOutLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtStartDateCheckOutLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtStartDateCheckOutLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'rdCheckoutLog
        resources.ApplyResources(Me.rdCheckoutLog, "rdCheckoutLog")
        Me.rdCheckoutLog.MenuManager = Me.BarManagerRecordMgr
        Me.rdCheckoutLog.Name = "rdCheckoutLog"
        Me.rdCheckoutLog.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdCheckoutLog.Properties.Appearance.Options.UseBackColor = True
        Me.rdCheckoutLog.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdCheckoutLog.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdCheckoutLog.Properties.Items"), resources.GetString("rdCheckoutLog.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdCheckoutLog.Properties.Items2"), resources.GetString("rdCheckoutLog.Properties.Items3"))})
        'tpBatchLog
        Me.tpBatchLog.Controls.Add(Me.pnlBatchLog)
        Me.tpBatchLog.Controls.Add(Me.pnlBatchLogTop)
        Me.tpBatchLog.Name = "tpBatchLog"
        resources.ApplyResources(Me.tpBatchLog, "tpBatchLog")
        Me.tpBatchLog.Tag = "BL"
        'pnlBatchLog
        Me.pnlBatchLog.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlBatchLog.Appearance.Options.UseBackColor = True
        Me.pnlBatchLog.Controls.Add(Me.cmdPrintBatchLog)
        Me.pnlBatchLog.Controls.Add(Me.gdBatchLog)
        resources.ApplyResources(Me.pnlBatchLog, "pnlBatchLog")
        Me.pnlBatchLog.Name = "pnlBatchLog"
        'cmdPrintBatchLog
        resources.ApplyResources(Me.cmdPrintBatchLog, "cmdPrintBatchLog")
        Me.cmdPrintBatchLog.Name = "cmdPrintBatchLog"
        'gdBatchLog
        resources.ApplyResources(Me.gdBatchLog, "gdBatchLog")
        Me.gdBatchLog.EmbeddedNavigator.Margin = CType(resources.GetObject("gdBatchLog.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdBatchLog.MainView = Me.gvBatchLog
        Me.gdBatchLog.Name = "gdBatchLog"
        Me.gdBatchLog.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvBatchLog})
        'gvBatchLog
        Me.gvBatchLog.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvBatchLog.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvBatchLog.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvBatchLog.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvBatchLog.GridControl = Me.gdBatchLog
        Me.gvBatchLog.Name = "gvBatchLog"
        Me.gvBatchLog.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvBatchLog.OptionsBehavior.Editable = False
        Me.gvBatchLog.OptionsCustomization.AllowColumnMoving = False
        Me.gvBatchLog.OptionsMenu.EnableColumnMenu = False
        Me.gvBatchLog.OptionsMenu.EnableFooterMenu = False
        Me.gvBatchLog.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvBatchLog.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvBatchLog.OptionsView.ColumnAutoWidth = False
        Me.gvBatchLog.OptionsView.EnableAppearanceEvenRow = True
        Me.gvBatchLog.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvBatchLog.OptionsView.ShowGroupPanel = False
        Me.gvBatchLog.OptionsView.ShowIndicator = False
        'pnlBatchLogTop
        Me.pnlBatchLogTop.Controls.Add(Me.cmdShowBatchLog)
        Me.pnlBatchLogTop.Controls.Add(Me.LabelControl3)
        Me.pnlBatchLogTop.Controls.Add(Me.dtEndDateBatchLog)
        Me.pnlBatchLogTop.Controls.Add(Me.dtStartDateBatchLog)
        Me.pnlBatchLogTop.Controls.Add(Me.rdBatchLog)
        resources.ApplyResources(Me.pnlBatchLogTop, "pnlBatchLogTop")
        Me.pnlBatchLogTop.Name = "pnlBatchLogTop"
        'cmdShowBatchLog
        resources.ApplyResources(Me.cmdShowBatchLog, "cmdShowBatchLog")
        Me.cmdShowBatchLog.Name = "cmdShowBatchLog"
        'LabelControl3
        Me.LabelControl3.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.LabelControl3.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.LabelControl3, "LabelControl3")
        Me.LabelControl3.Name = "LabelControl3"
        'dtEndDateBatchLog
        resources.ApplyResources(Me.dtEndDateBatchLog, "dtEndDateBatchLog")
        Me.dtEndDateBatchLog.Name = "dtEndDateBatchLog"
        Me.dtEndDateBatchLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtEndDateBatchLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtEndDateBatchLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'dtStartDateBatchLog
        resources.ApplyResources(Me.dtStartDateBatchLog, "dtStartDateBatchLog")
        Me.dtStartDateBatchLog.Name = "dtStartDateBatchLog"
        Me.dtStartDateBatchLog.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtStartDateBatchLog.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtStartDateBatchLog.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        'rdBatchLog
        resources.ApplyResources(Me.rdBatchLog, "rdBatchLog")
        Me.rdBatchLog.MenuManager = Me.BarManagerRecordMgr
        Me.rdBatchLog.Name = "rdBatchLog"
        Me.rdBatchLog.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdBatchLog.Properties.Appearance.Options.UseBackColor = True
        Me.rdBatchLog.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdBatchLog.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdBatchLog.Properties.Items"), resources.GetString("rdBatchLog.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdBatchLog.Properties.Items2"), resources.GetString("rdBatchLog.Properties.Items3"))})
        'tpNewRecord
        resources.ApplyResources(Me.tpNewRecord, "tpNewRecord")
        Me.tpNewRecord.Controls.Add(Me.pnlNewRecord)
        Me.tpNewRecord.Name = "tpNewRecord"
        Me.tpNewRecord.Tag = "NR"
        'pnlNewRecord
        Me.pnlNewRecord.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.pnlNewRecord.Appearance.Options.UseBackColor = True
        Me.pnlNewRecord.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlNewRecord.ContentImage = CType(resources.GetObject("pnlNewRecord.ContentImage"), System.Drawing.Image)
        Me.pnlNewRecord.ContentImageAlignment = System.Drawing.ContentAlignment.TopRight
        resources.ApplyResources(Me.pnlNewRecord, "pnlNewRecord")
        Me.pnlNewRecord.Name = "pnlNewRecord"
        'tpRejectedBatch
        Me.tpRejectedBatch.Controls.Add(Me.pnlRejectedBatch)
        Me.tpRejectedBatch.Name = "tpRejectedBatch"
        resources.ApplyResources(Me.tpRejectedBatch, "tpRejectedBatch")
        Me.tpRejectedBatch.Tag = "RB"
        'pnlRejectedBatch
        Me.pnlRejectedBatch.Appearance.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.pnlRejectedBatch.Appearance.Options.UseBackColor = True
        Me.pnlRejectedBatch.Controls.Add(Me.gdRejectedBatch)
        resources.ApplyResources(Me.pnlRejectedBatch, "pnlRejectedBatch")
        Me.pnlRejectedBatch.Name = "pnlRejectedBatch"
        'gdRejectedBatch
        resources.ApplyResources(Me.gdRejectedBatch, "gdRejectedBatch")
        Me.gdRejectedBatch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdRejectedBatch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdRejectedBatch.MainView = Me.gvRejectedBatch
        Me.gdRejectedBatch.Name = "gdRejectedBatch"
        Me.gdRejectedBatch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvRejectedBatch})
        'gvRejectedBatch
        Me.gvRejectedBatch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvRejectedBatch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvRejectedBatch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvRejectedBatch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvRejectedBatch.GridControl = Me.gdRejectedBatch
        Me.gvRejectedBatch.Name = "gvRejectedBatch"
        Me.gvRejectedBatch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvRejectedBatch.OptionsBehavior.Editable = False
        Me.gvRejectedBatch.OptionsCustomization.AllowColumnMoving = False
        Me.gvRejectedBatch.OptionsMenu.EnableColumnMenu = False
        Me.gvRejectedBatch.OptionsMenu.EnableFooterMenu = False
        Me.gvRejectedBatch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvRejectedBatch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvRejectedBatch.OptionsView.ColumnAutoWidth = False
        Me.gvRejectedBatch.OptionsView.EnableAppearanceEvenRow = True
        Me.gvRejectedBatch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvRejectedBatch.OptionsView.ShowGroupPanel = False
        Me.gvRejectedBatch.OptionsView.ShowIndicator = False
        'cmdFilterPanel
        Me.cmdFilterPanel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdFilterPanel.Appearance.Options.UseBackColor = True
        Me.cmdFilterPanel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        resources.ApplyResources(Me.cmdFilterPanel, "cmdFilterPanel")
        Me.cmdFilterPanel.ImageOptions.Image = CType(resources.GetObject("cmdFilterPanel.ImageOptions.Image"), System.Drawing.Image)
        Me.cmdFilterPanel.Name = "cmdFilterPanel"
        'GridView1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowIncrementalSearch = True
        'BarLargeButtonItem2
        resources.ApplyResources(Me.BarLargeButtonItem2, "BarLargeButtonItem2")
        Me.BarLargeButtonItem2.Id = 5
        Me.BarLargeButtonItem2.ImageOptions.ImageIndex = CType(resources.GetObject("BarLargeButtonItem2.ImageOptions.ImageIndex"), Integer)
        Me.BarLargeButtonItem2.Name = "BarLargeButtonItem2"
        'pnlMenu
        Me.pnlMenu.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.pnlMenu.Appearance.BackColor2 = CType(resources.GetObject("pnlMenu.Appearance.BackColor2"), System.Drawing.Color)
        Me.pnlMenu.Appearance.BorderColor = System.Drawing.Color.Transparent
        Me.pnlMenu.Appearance.GradientMode = CType(resources.GetObject("pnlMenu.Appearance.GradientMode"), System.Drawing.Drawing2D.LinearGradientMode)
        Me.pnlMenu.Appearance.Options.UseBackColor = True
        Me.pnlMenu.Appearance.Options.UseBorderColor = True
        Me.pnlMenu.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlMenu.Controls.Add(Me.lblHeaderValue)
        Me.pnlMenu.Controls.Add(Me.lblHeaderRecMgmt)
        Me.pnlMenu.Controls.Add(Me.cmdFilterPanel)
        resources.ApplyResources(Me.pnlMenu, "pnlMenu")
        Me.pnlMenu.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.pnlMenu.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlMenu.Name = "pnlMenu"
        'lblHeaderValue
        Me.lblHeaderValue.Appearance.Font = CType(resources.GetObject("lblHeaderValue.Appearance.Font"), System.Drawing.Font)
        Me.lblHeaderValue.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.lblHeaderValue, "lblHeaderValue")
        Me.lblHeaderValue.Name = "lblHeaderValue"
        'lblHeaderRecMgmt
        Me.lblHeaderRecMgmt.Appearance.Font = CType(resources.GetObject("lblHeaderRecMgmt.Appearance.Font"), System.Drawing.Font)
        Me.lblHeaderRecMgmt.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblHeaderRecMgmt.Appearance.Options.UseFont = True
        Me.lblHeaderRecMgmt.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.lblHeaderRecMgmt, "lblHeaderRecMgmt")
        Me.lblHeaderRecMgmt.Name = "lblHeaderRecMgmt"
        'frmRTNRecordManagement
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.grpRecordMgmt)
        Me.Controls.Add(Me.NavBarControl1)
        Me.Controls.Add(Me.pnlMenu)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmRTNRecordManagement"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.BarManagerRecordMgr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgReCmgrSmall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpRecordMgmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecordMgmt.ResumeLayout(False)
        CType(Me.tcRecordMgmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcRecordMgmt.ResumeLayout(False)
        Me.tpSearchRecords.ResumeLayout(False)
        CType(Me.pnlSearchRecords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearchRecords.ResumeLayout(False)
        CType(Me.gdRecordsSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvRecordsSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpAuditlogRecord.ResumeLayout(False)
        CType(Me.pnlRecordLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRecordLog.ResumeLayout(False)
        CType(Me.gdRecordLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvRecordLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlSepaceRecordLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlRecordLogTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRecordLogTop.ResumeLayout(False)
        Me.pnlRecordLogTop.PerformLayout()
        CType(Me.dtEndDateRecordLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEndDateRecordLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateRecordLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateRecordLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdDateRangeRecordLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCustomFields.ResumeLayout(False)
        CType(Me.pnlCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCustomFields.ResumeLayout(False)
        CType(Me.grpCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCustomFields.ResumeLayout(False)
        CType(Me.gdCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpHoldType.ResumeLayout(False)
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHoldType.ResumeLayout(False)
        CType(Me.grpHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpHoldType.ResumeLayout(False)
        CType(Me.gdHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit2.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCheckOut.ResumeLayout(False)
        CType(Me.pnlCORecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCORecord.ResumeLayout(False)
        CType(Me.gdCORecord, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCORecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCirculation.ResumeLayout(False)
        CType(Me.pnlCirculation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCirculation.ResumeLayout(False)
        CType(Me.grpCirculation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCirculation.ResumeLayout(False)
        CType(Me.grpCirculatationSe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCirculatationSe.ResumeLayout(False)
        CType(Me.pnlCOUserSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOUserSettings.ResumeLayout(False)
        Me.pnlCOUserSettings.PerformLayout()
        CType(Me.spnCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnCODueTime.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdCOUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCOUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpFiscalYear.ResumeLayout(False)
        CType(Me.pnlFiscalYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFiscalYear.ResumeLayout(False)
        CType(Me.grpFiscalYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFiscalYear.ResumeLayout(False)
        CType(Me.gdYearDefinition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvYearDefinition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit1.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemDateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSecurity.ResumeLayout(False)
        CType(Me.pnlSecurity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSecurity.ResumeLayout(False)
        CType(Me.grpSecurity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSecurity.ResumeLayout(False)
        CType(Me.gdRTNRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvRTNRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpRecordSeries.ResumeLayout(False)
        Me.tpRecordSeries.PerformLayout()
        CType(Me.pnlRecordSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRecordSeries.ResumeLayout(False)
        CType(Me.grpRecordSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecordSeries.ResumeLayout(False)
        CType(Me.trvRecordSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOpenBatch.ResumeLayout(False)
        CType(Me.pnlOpenBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOpenBatch.ResumeLayout(False)
        CType(Me.gdOpenBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvOpenBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpApprovedBatch.ResumeLayout(False)
        CType(Me.pnlApprovedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlApprovedBatch.ResumeLayout(False)
        CType(Me.gdApprovedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvApprovedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDisposedBatch.ResumeLayout(False)
        CType(Me.pnlDestroyedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDestroyedBatch.ResumeLayout(False)
        CType(Me.gdDisposedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvDisposedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpCheckoutLog.ResumeLayout(False)
        CType(Me.pnlCOLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOLog.ResumeLayout(False)
        CType(Me.gdCOlog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCOLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlSpaceCheckOutLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlCheckOutLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCheckOutLog.ResumeLayout(False)
        Me.pnlCheckOutLog.PerformLayout()
        CType(Me.dtEndDateCheckOutLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEndDateCheckOutLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateCheckOutLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateCheckOutLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdCheckoutLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpBatchLog.ResumeLayout(False)
        CType(Me.pnlBatchLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBatchLog.ResumeLayout(False)
        CType(Me.gdBatchLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvBatchLog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBatchLogTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBatchLogTop.ResumeLayout(False)
        Me.pnlBatchLogTop.PerformLayout()
        CType(Me.dtEndDateBatchLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEndDateBatchLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateBatchLog.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartDateBatchLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdBatchLog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpNewRecord.ResumeLayout(False)
        CType(Me.pnlNewRecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpRejectedBatch.ResumeLayout(False)
        CType(Me.pnlRejectedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRejectedBatch.ResumeLayout(False)
        CType(Me.gdRejectedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvRejectedBatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
