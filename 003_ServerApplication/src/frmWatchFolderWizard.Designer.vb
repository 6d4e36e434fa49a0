<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWatchFolderWizard
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWatchFolderWizard))
        Me.tcWatchFolder = New DevExpress.XtraTab.XtraTabControl()
        Me.tabStep1 = New DevExpress.XtraTab.XtraTabPage()
        Me.grpDestOpt = New DevExpress.XtraEditors.GroupControl()
        Me.txtLocation = New DevExpress.XtraEditors.TextEdit()
        Me.RbtnDestOpt = New DevExpress.XtraEditors.RadioGroup()
        Me.cmdBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnNext = New DevExpress.XtraEditors.SimpleButton()
        Me.grpImportOpt = New DevExpress.XtraEditors.GroupControl()
        Me.spnMinutes = New DevExpress.XtraEditors.SpinEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.rbtnWFOption = New DevExpress.XtraEditors.RadioGroup()
        Me.chkOrgDate = New DevExpress.XtraEditors.CheckEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpSource = New DevExpress.XtraEditors.GroupControl()
        Me.chkIncludeSubFolder = New DevExpress.XtraEditors.CheckEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.txtwatchfolderpath = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.txtName = New DevExpress.XtraEditors.TextEdit()
        Me.lblDesc = New DevExpress.XtraEditors.LabelControl()
        Me.tabStep2 = New DevExpress.XtraTab.XtraTabPage()
        Me.grpOwner = New DevExpress.XtraEditors.GroupControl()
        Me.LkpUsers = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblFileOwner = New DevExpress.XtraEditors.LabelControl()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.btnFinish = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel2 = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPrevious = New DevExpress.XtraEditors.SimpleButton()
        Me.grpAllowed = New DevExpress.XtraEditors.GroupControl()
        Me.lstAssignUser = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.lblAuser = New DevExpress.XtraEditors.LabelControl()
        Me.btnRemoveUser = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddUser = New DevExpress.XtraEditors.SimpleButton()
        Me.tabctrlUG = New DevExpress.XtraTab.XtraTabControl()
        Me.tabGroup = New DevExpress.XtraTab.XtraTabPage()
        Me.ilbxGroup = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.tabUser = New DevExpress.XtraTab.XtraTabPage()
        Me.ilbxUser = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.grpMetadata = New DevExpress.XtraEditors.GroupControl()
        Me.grdProperty = New DevExpress.XtraGrid.GridControl()
        Me.gvProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFileDesc = New DevExpress.XtraEditors.LabelControl()
        Me.txtFileDesc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.tcWatchFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcWatchFolder.SuspendLayout()
        Me.tabStep1.SuspendLayout()
        CType(Me.grpDestOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDestOpt.SuspendLayout()
        CType(Me.txtLocation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RbtnDestOpt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpImportOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpImportOpt.SuspendLayout()
        CType(Me.spnMinutes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.rbtnWFOption.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOrgDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSource.SuspendLayout()
        CType(Me.chkIncludeSubFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtwatchfolderpath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabStep2.SuspendLayout()
        CType(Me.grpOwner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOwner.SuspendLayout()
        CType(Me.LkpUsers.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpAllowed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAllowed.SuspendLayout()
        CType(Me.lstAssignUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabctrlUG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabctrlUG.SuspendLayout()
        Me.tabGroup.SuspendLayout()
        CType(Me.ilbxGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUser.SuspendLayout()
        CType(Me.ilbxUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMetadata, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMetadata.SuspendLayout()
        CType(Me.grdProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFileDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcWatchFolder
        '
        resources.ApplyResources(Me.tcWatchFolder, "tcWatchFolder")
        Me.tcWatchFolder.Name = "tcWatchFolder"
        Me.tcWatchFolder.SelectedTabPage = Me.tabStep1
        Me.tcWatchFolder.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabStep1, Me.tabStep2})
        '
        'tabStep1
        '
        Me.tabStep1.Controls.Add(Me.grpDestOpt)
        Me.tabStep1.Controls.Add(Me.PictureEdit2)
        Me.tabStep1.Controls.Add(Me.btnCancel)
        Me.tabStep1.Controls.Add(Me.btnNext)
        Me.tabStep1.Controls.Add(Me.grpImportOpt)
        Me.tabStep1.Controls.Add(Me.grpSource)
        Me.tabStep1.Name = "tabStep1"
        resources.ApplyResources(Me.tabStep1, "tabStep1")
        '
        'grpDestOpt
        '
        Me.grpDestOpt.AppearanceCaption.Font = CType(resources.GetObject("grpDestOpt.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpDestOpt.AppearanceCaption.Options.UseFont = True
        Me.grpDestOpt.Controls.Add(Me.txtLocation)
        Me.grpDestOpt.Controls.Add(Me.RbtnDestOpt)
        Me.grpDestOpt.Controls.Add(Me.cmdBrowse)
        resources.ApplyResources(Me.grpDestOpt, "grpDestOpt")
        Me.grpDestOpt.Name = "grpDestOpt"
        '
        'txtLocation
        '
        resources.ApplyResources(Me.txtLocation, "txtLocation")
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Properties.Appearance.BackColor = CType(resources.GetObject("txtLocation.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.txtLocation.Properties.Appearance.Options.UseBackColor = True
        Me.txtLocation.Properties.MaxLength = 500
        '
        'RbtnDestOpt
        '
        resources.ApplyResources(Me.RbtnDestOpt, "RbtnDestOpt")
        Me.RbtnDestOpt.Name = "RbtnDestOpt"
        Me.RbtnDestOpt.Properties.Appearance.BackColor = CType(resources.GetObject("RbtnDestOpt.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.RbtnDestOpt.Properties.Appearance.Options.UseBackColor = True
        Me.RbtnDestOpt.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RbtnDestOpt.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("RbtnDestOpt.Properties.Items"), Object), resources.GetString("RbtnDestOpt.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("RbtnDestOpt.Properties.Items2"), Object), resources.GetString("RbtnDestOpt.Properties.Items3"))})
        '
        'cmdBrowse
        '
        resources.ApplyResources(Me.cmdBrowse, "cmdBrowse")
        Me.cmdBrowse.Name = "cmdBrowse"
        '
        'PictureEdit2
        '
        resources.ApplyResources(Me.PictureEdit2, "PictureEdit2")
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        '
        'grpImportOpt
        '
        Me.grpImportOpt.AppearanceCaption.Font = CType(resources.GetObject("grpImportOpt.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpImportOpt.AppearanceCaption.Options.UseFont = True
        Me.grpImportOpt.Controls.Add(Me.spnMinutes)
        Me.grpImportOpt.Controls.Add(Me.Label3)
        Me.grpImportOpt.Controls.Add(Me.PanelControl1)
        Me.grpImportOpt.Controls.Add(Me.chkOrgDate)
        Me.grpImportOpt.Controls.Add(Me.Label2)
        Me.grpImportOpt.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.grpImportOpt, "grpImportOpt")
        Me.grpImportOpt.Name = "grpImportOpt"
        '
        'spnMinutes
        '
        resources.ApplyResources(Me.spnMinutes, "spnMinutes")
        Me.spnMinutes.Name = "spnMinutes"
        Me.spnMinutes.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spnMinutes.Properties.IsFloatValue = False
        Me.spnMinutes.Properties.Mask.EditMask = resources.GetString("spnMinutes.Properties.Mask.EditMask")
        Me.spnMinutes.Properties.MaxValue = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.spnMinutes.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.rbtnWFOption)
        resources.ApplyResources(Me.PanelControl1, "PanelControl1")
        Me.PanelControl1.Name = "PanelControl1"
        '
        'rbtnWFOption
        '
        resources.ApplyResources(Me.rbtnWFOption, "rbtnWFOption")
        Me.rbtnWFOption.Name = "rbtnWFOption"
        Me.rbtnWFOption.Properties.Appearance.BackColor = CType(resources.GetObject("rbtnWFOption.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.rbtnWFOption.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnWFOption.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnWFOption.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("rbtnWFOption.Properties.Items"), Object), resources.GetString("rbtnWFOption.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("rbtnWFOption.Properties.Items2"), Object), resources.GetString("rbtnWFOption.Properties.Items3")), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("rbtnWFOption.Properties.Items4"), Object), resources.GetString("rbtnWFOption.Properties.Items5"))})
        '
        'chkOrgDate
        '
        resources.ApplyResources(Me.chkOrgDate, "chkOrgDate")
        Me.chkOrgDate.Name = "chkOrgDate"
        Me.chkOrgDate.Properties.Caption = resources.GetString("chkOrgDate.Properties.Caption")
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'grpSource
        '
        Me.grpSource.AppearanceCaption.Font = CType(resources.GetObject("grpSource.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpSource.AppearanceCaption.Options.UseFont = True
        Me.grpSource.Controls.Add(Me.chkIncludeSubFolder)
        Me.grpSource.Controls.Add(Me.btnBrowse)
        Me.grpSource.Controls.Add(Me.txtwatchfolderpath)
        Me.grpSource.Controls.Add(Me.LabelControl2)
        Me.grpSource.Controls.Add(Me.txtName)
        Me.grpSource.Controls.Add(Me.lblDesc)
        resources.ApplyResources(Me.grpSource, "grpSource")
        Me.grpSource.Name = "grpSource"
        '
        'chkIncludeSubFolder
        '
        resources.ApplyResources(Me.chkIncludeSubFolder, "chkIncludeSubFolder")
        Me.chkIncludeSubFolder.Name = "chkIncludeSubFolder"
        Me.chkIncludeSubFolder.Properties.Caption = resources.GetString("chkIncludeSubFolder.Properties.Caption")
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        '
        'txtwatchfolderpath
        '
        resources.ApplyResources(Me.txtwatchfolderpath, "txtwatchfolderpath")
        Me.txtwatchfolderpath.Name = "txtwatchfolderpath"
        Me.txtwatchfolderpath.Properties.MaxLength = 255
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        Me.txtName.Properties.MaxLength = 150
        '
        'lblDesc
        '
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'tabStep2
        '
        Me.tabStep2.Controls.Add(Me.grpOwner)
        Me.tabStep2.Controls.Add(Me.PictureEdit1)
        Me.tabStep2.Controls.Add(Me.btnFinish)
        Me.tabStep2.Controls.Add(Me.btnCancel2)
        Me.tabStep2.Controls.Add(Me.btnPrevious)
        Me.tabStep2.Controls.Add(Me.grpAllowed)
        Me.tabStep2.Controls.Add(Me.grpMetadata)
        Me.tabStep2.Name = "tabStep2"
        resources.ApplyResources(Me.tabStep2, "tabStep2")
        '
        'grpOwner
        '
        Me.grpOwner.AppearanceCaption.Font = CType(resources.GetObject("grpOwner.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpOwner.AppearanceCaption.Options.UseFont = True
        Me.grpOwner.Controls.Add(Me.LkpUsers)
        Me.grpOwner.Controls.Add(Me.lblFileOwner)
        resources.ApplyResources(Me.grpOwner, "grpOwner")
        Me.grpOwner.Name = "grpOwner"
        '
        'LkpUsers
        '
        resources.ApplyResources(Me.LkpUsers, "LkpUsers")
        Me.LkpUsers.Name = "LkpUsers"
        Me.LkpUsers.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LkpUsers.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.LkpUsers.Properties.NullText = resources.GetString("LkpUsers.Properties.NullText")
        Me.LkpUsers.Properties.ShowHeader = False
        Me.LkpUsers.Properties.ShowLines = False
        Me.LkpUsers.Properties.SortColumnIndex = 1
        '
        'lblFileOwner
        '
        Me.lblFileOwner.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        resources.ApplyResources(Me.lblFileOwner, "lblFileOwner")
        Me.lblFileOwner.Name = "lblFileOwner"
        '
        'PictureEdit1
        '
        resources.ApplyResources(Me.PictureEdit1, "PictureEdit1")
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
        '
        'btnFinish
        '
        resources.ApplyResources(Me.btnFinish, "btnFinish")
        Me.btnFinish.Name = "btnFinish"
        '
        'btnCancel2
        '
        resources.ApplyResources(Me.btnCancel2, "btnCancel2")
        Me.btnCancel2.Name = "btnCancel2"
        '
        'btnPrevious
        '
        resources.ApplyResources(Me.btnPrevious, "btnPrevious")
        Me.btnPrevious.Name = "btnPrevious"
        '
        'grpAllowed
        '
        Me.grpAllowed.AppearanceCaption.Font = CType(resources.GetObject("grpAllowed.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpAllowed.AppearanceCaption.Options.UseFont = True
        Me.grpAllowed.Controls.Add(Me.lstAssignUser)
        Me.grpAllowed.Controls.Add(Me.lblAuser)
        Me.grpAllowed.Controls.Add(Me.btnRemoveUser)
        Me.grpAllowed.Controls.Add(Me.btnAddUser)
        Me.grpAllowed.Controls.Add(Me.tabctrlUG)
        Me.grpAllowed.Controls.Add(Me.LabelControl6)
        resources.ApplyResources(Me.grpAllowed, "grpAllowed")
        Me.grpAllowed.Name = "grpAllowed"
        '
        'lstAssignUser
        '
        Me.lstAssignUser.ItemHeight = 18
        resources.ApplyResources(Me.lstAssignUser, "lstAssignUser")
        Me.lstAssignUser.Name = "lstAssignUser"
        '
        'lblAuser
        '
        resources.ApplyResources(Me.lblAuser, "lblAuser")
        Me.lblAuser.Name = "lblAuser"
        '
        'btnRemoveUser
        '
        Me.btnRemoveUser.Appearance.ForeColor = CType(resources.GetObject("btnRemoveUser.Appearance.ForeColor"), System.Drawing.Color)
        Me.btnRemoveUser.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.btnRemoveUser, "btnRemoveUser")
        Me.btnRemoveUser.Name = "btnRemoveUser"
        '
        'btnAddUser
        '
        Me.btnAddUser.Appearance.ForeColor = CType(resources.GetObject("btnAddUser.Appearance.ForeColor"), System.Drawing.Color)
        Me.btnAddUser.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.btnAddUser, "btnAddUser")
        Me.btnAddUser.Name = "btnAddUser"
        '
        'tabctrlUG
        '
        Me.tabctrlUG.Appearance.BackColor = CType(resources.GetObject("tabctrlUG.Appearance.BackColor"), System.Drawing.Color)
        Me.tabctrlUG.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.tabctrlUG, "tabctrlUG")
        Me.tabctrlUG.Name = "tabctrlUG"
        Me.tabctrlUG.SelectedTabPage = Me.tabGroup
        Me.tabctrlUG.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabUser, Me.tabGroup})
        '
        'tabGroup
        '
        Me.tabGroup.Controls.Add(Me.ilbxGroup)
        Me.tabGroup.Name = "tabGroup"
        resources.ApplyResources(Me.tabGroup, "tabGroup")
        '
        'ilbxGroup
        '
        resources.ApplyResources(Me.ilbxGroup, "ilbxGroup")
        Me.ilbxGroup.ItemHeight = 18
        Me.ilbxGroup.Name = "ilbxGroup"
        '
        'tabUser
        '
        Me.tabUser.Appearance.PageClient.BackColor = CType(resources.GetObject("tabUser.Appearance.PageClient.BackColor"), System.Drawing.Color)
        Me.tabUser.Appearance.PageClient.Options.UseBackColor = True
        Me.tabUser.Controls.Add(Me.ilbxUser)
        Me.tabUser.Name = "tabUser"
        resources.ApplyResources(Me.tabUser, "tabUser")
        '
        'ilbxUser
        '
        resources.ApplyResources(Me.ilbxUser, "ilbxUser")
        Me.ilbxUser.ItemHeight = 18
        Me.ilbxUser.Name = "ilbxUser"
        '
        'LabelControl6
        '
        resources.ApplyResources(Me.LabelControl6, "LabelControl6")
        Me.LabelControl6.Name = "LabelControl6"
        '
        'grpMetadata
        '
        Me.grpMetadata.AppearanceCaption.Font = CType(resources.GetObject("grpMetadata.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpMetadata.AppearanceCaption.Options.UseFont = True
        Me.grpMetadata.Controls.Add(Me.grdProperty)
        Me.grpMetadata.Controls.Add(Me.btnDelete)
        Me.grpMetadata.Controls.Add(Me.btnAdd)
        Me.grpMetadata.Controls.Add(Me.lblFileDesc)
        Me.grpMetadata.Controls.Add(Me.txtFileDesc)
        Me.grpMetadata.Controls.Add(Me.LabelControl5)
        resources.ApplyResources(Me.grpMetadata, "grpMetadata")
        Me.grpMetadata.Name = "grpMetadata"
        '
        'grdProperty
        '
        resources.ApplyResources(Me.grdProperty, "grdProperty")
        Me.grdProperty.MainView = Me.gvProperty
        Me.grdProperty.Name = "grdProperty"
        Me.grdProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvProperty, Me.GridView2})
        '
        'gvProperty
        '
        Me.gvProperty.GridControl = Me.grdProperty
        Me.gvProperty.Name = "gvProperty"
        Me.gvProperty.OptionsCustomization.AllowColumnMoving = False
        Me.gvProperty.OptionsCustomization.AllowGroup = False
        Me.gvProperty.OptionsView.ShowGroupPanel = False
        Me.gvProperty.OptionsView.ShowIndicator = False
        '
        'GridView2
        '
        Me.GridView2.GridControl = Me.grdProperty
        Me.GridView2.Name = "GridView2"
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        '
        'lblFileDesc
        '
        resources.ApplyResources(Me.lblFileDesc, "lblFileDesc")
        Me.lblFileDesc.Name = "lblFileDesc"
        '
        'txtFileDesc
        '
        resources.ApplyResources(Me.txtFileDesc, "txtFileDesc")
        Me.txtFileDesc.Name = "txtFileDesc"
        Me.txtFileDesc.Properties.MaxLength = 500
        '
        'LabelControl5
        '
        resources.ApplyResources(Me.LabelControl5, "LabelControl5")
        Me.LabelControl5.Name = "LabelControl5"
        '
        'frmWatchFolderWizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tcWatchFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWatchFolderWizard"
        CType(Me.tcWatchFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcWatchFolder.ResumeLayout(False)
        Me.tabStep1.ResumeLayout(False)
        CType(Me.grpDestOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDestOpt.ResumeLayout(False)
        CType(Me.txtLocation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RbtnDestOpt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpImportOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpImportOpt.ResumeLayout(False)
        Me.grpImportOpt.PerformLayout()
        CType(Me.spnMinutes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.rbtnWFOption.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOrgDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSource.ResumeLayout(False)
        Me.grpSource.PerformLayout()
        CType(Me.chkIncludeSubFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtwatchfolderpath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabStep2.ResumeLayout(False)
        CType(Me.grpOwner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOwner.ResumeLayout(False)
        CType(Me.LkpUsers.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpAllowed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAllowed.ResumeLayout(False)
        Me.grpAllowed.PerformLayout()
        CType(Me.lstAssignUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabctrlUG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabctrlUG.ResumeLayout(False)
        Me.tabGroup.ResumeLayout(False)
        CType(Me.ilbxGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUser.ResumeLayout(False)
        CType(Me.ilbxUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpMetadata, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMetadata.ResumeLayout(False)
        Me.grpMetadata.PerformLayout()
        CType(Me.grdProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFileDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcWatchFolder As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabStep1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents grpImportOpt As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpSource As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tabStep2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents txtwatchfolderpath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkIncludeSubFolder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkOrgDate As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpMetadata As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFileDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFileDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grdProperty As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvProperty As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpAllowed As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tabctrlUG As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabUser As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ilbxUser As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents tabGroup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ilbxGroup As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents btnRemoveUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblAuser As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnFinish As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPrevious As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lstAssignUser As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents rbtnWFOption As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents spnMinutes As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents grpDestOpt As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtLocation As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RbtnDestOpt As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cmdBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpOwner As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblFileOwner As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LkpUsers As DevExpress.XtraEditors.LookUpEdit
End Class
