<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRTNSecurity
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRTNSecurity))
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.grpRTNSecurity = New DevExpress.XtraEditors.GroupControl()
        Me.clbxRTNRight = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.DefaultToolTipController1 = New DevExpress.Utils.DefaultToolTipController(Me.components)
        Me.pnlRTNRight = New DevExpress.XtraEditors.PanelControl()
        Me.tabctrlUG = New DevExpress.XtraTab.XtraTabControl()
        Me.tabUser = New DevExpress.XtraTab.XtraTabPage()
        Me.ilbxUser = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.tabGroup = New DevExpress.XtraTab.XtraTabPage()
        Me.ilbxGroup = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.lblTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblName = New DevExpress.XtraEditors.LabelControl()
        Me.lblNameValue = New DevExpress.XtraEditors.LabelControl()
        CType(Me.grpRTNSecurity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRTNSecurity.SuspendLayout()
        CType(Me.clbxRTNRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlRTNRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRTNRight.SuspendLayout()
        CType(Me.tabctrlUG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabctrlUG.SuspendLayout()
        Me.tabUser.SuspendLayout()
        CType(Me.ilbxUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabGroup.SuspendLayout()
        CType(Me.ilbxGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSave.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleRight
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'grpRTNSecurity
        '
        Me.grpRTNSecurity.AppearanceCaption.Options.UseFont = True
        Me.grpRTNSecurity.Controls.Add(Me.clbxRTNRight)
        resources.ApplyResources(Me.grpRTNSecurity, "grpRTNSecurity")
        Me.grpRTNSecurity.Name = "grpRTNSecurity"
        Me.grpRTNSecurity.ToolTipController = Me.DefaultToolTipController1.DefaultController
        '
        'clbxRTNRight
        '
        Me.clbxRTNRight.CheckOnClick = True
        resources.ApplyResources(Me.clbxRTNRight, "clbxRTNRight")
        Me.clbxRTNRight.ItemHeight = 20
        Me.clbxRTNRight.Items.AddRange(New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items"), resources.GetString("clbxRTNRight.Items1")), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items2"), resources.GetString("clbxRTNRight.Items3")), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items4"), resources.GetString("clbxRTNRight.Items5")), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items6"), resources.GetString("clbxRTNRight.Items7")), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items8"), resources.GetString("clbxRTNRight.Items9")), New DevExpress.XtraEditors.Controls.CheckedListBoxItem(resources.GetString("clbxRTNRight.Items10"), resources.GetString("clbxRTNRight.Items11"))})
        Me.clbxRTNRight.MultiColumn = True
        Me.clbxRTNRight.Name = "clbxRTNRight"
        '
        'DefaultToolTipController1
        '
        '
        '
        '
        Me.DefaultToolTipController1.DefaultController.AutoPopDelay = 30000
        Me.DefaultToolTipController1.DefaultController.IconSize = DevExpress.Utils.ToolTipIconSize.Small
        Me.DefaultToolTipController1.DefaultController.InitialDelay = 1
        Me.DefaultToolTipController1.DefaultController.Rounded = True
        '
        'pnlRTNRight
        '
        Me.DefaultToolTipController1.SetAllowHtmlText(Me.pnlRTNRight, CType(resources.GetObject("pnlRTNRight.AllowHtmlText"), DevExpress.Utils.DefaultBoolean))
        Me.pnlRTNRight.Controls.Add(Me.grpRTNSecurity)
        Me.pnlRTNRight.Controls.Add(Me.tabctrlUG)
        resources.ApplyResources(Me.pnlRTNRight, "pnlRTNRight")
        Me.pnlRTNRight.Name = "pnlRTNRight"
        '
        'tabctrlUG
        '
        Me.tabctrlUG.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabctrlUG.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.tabctrlUG, "tabctrlUG")
        Me.tabctrlUG.Name = "tabctrlUG"
        Me.tabctrlUG.SelectedTabPage = Me.tabUser
        Me.tabctrlUG.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabUser, Me.tabGroup})
        '
        'tabUser
        '
        Me.tabUser.Appearance.PageClient.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabUser.Appearance.PageClient.Options.UseBackColor = True
        Me.tabUser.Controls.Add(Me.ilbxUser)
        Me.tabUser.Name = "tabUser"
        resources.ApplyResources(Me.tabUser, "tabUser")
        Me.tabUser.Tag = "0"
        '
        'ilbxUser
        '
        Me.ilbxUser.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.ilbxUser, "ilbxUser")
        Me.ilbxUser.ItemHeight = 18
        Me.ilbxUser.Name = "ilbxUser"
        '
        'tabGroup
        '
        Me.tabGroup.Controls.Add(Me.ilbxGroup)
        Me.tabGroup.Name = "tabGroup"
        resources.ApplyResources(Me.tabGroup, "tabGroup")
        Me.tabGroup.Tag = "1"
        '
        'ilbxGroup
        '
        Me.ilbxGroup.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.ilbxGroup, "ilbxGroup")
        Me.ilbxGroup.ItemHeight = 18
        Me.ilbxGroup.Name = "ilbxGroup"
        '
        'lblTitle
        '
        Me.lblTitle.Appearance.Font = CType(resources.GetObject("lblTitle.Appearance.Font"), System.Drawing.Font)
        Me.lblTitle.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblNameValue
        '
        resources.ApplyResources(Me.lblNameValue, "lblNameValue")
        Me.lblNameValue.Name = "lblNameValue"
        '
        'FrmRTNSecurity
        '
        Me.AcceptButton = Me.cmdSave
        Me.DefaultToolTipController1.SetAllowHtmlText(Me, CType(resources.GetObject("$this.AllowHtmlText"), DevExpress.Utils.DefaultBoolean))
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblNameValue)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pnlRTNRight)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRTNSecurity"
        Me.ShowInTaskbar = False
        CType(Me.grpRTNSecurity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRTNSecurity.ResumeLayout(False)
        CType(Me.clbxRTNRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlRTNRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRTNRight.ResumeLayout(False)
        CType(Me.tabctrlUG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabctrlUG.ResumeLayout(False)
        Me.tabUser.ResumeLayout(False)
        CType(Me.ilbxUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabGroup.ResumeLayout(False)
        CType(Me.ilbxGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpRTNSecurity As DevExpress.XtraEditors.GroupControl
    Friend WithEvents clbxRTNRight As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents tabctrlUG As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabUser As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ilbxUser As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents tabGroup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents ilbxGroup As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents pnlRTNRight As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents DefaultToolTipController1 As DevExpress.Utils.DefaultToolTipController
    Friend WithEvents lblName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNameValue As DevExpress.XtraEditors.LabelControl
End Class
