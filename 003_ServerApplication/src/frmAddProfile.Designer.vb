<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddProfile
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

    Friend WithEvents pnlProfile As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblProfile As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtProfile As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDescr As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblAvailProp As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAssProp As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdAssgProp As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAssgProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdAvailProp As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAvailProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdRemoveAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAddAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCreateProfile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddProfile))
        Me.pnlProfile = New DevExpress.XtraEditors.PanelControl
        Me.cmdCreateProfile = New DevExpress.XtraEditors.SimpleButton
        Me.cmdDown = New DevExpress.XtraEditors.SimpleButton
        Me.cmdUp = New DevExpress.XtraEditors.SimpleButton
        Me.cmdRemoveAll = New DevExpress.XtraEditors.SimpleButton
        Me.cmdRemove = New DevExpress.XtraEditors.SimpleButton
        Me.gdAssgProp = New DevExpress.XtraGrid.GridControl
        Me.gvAssgProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.lblAssProp = New DevExpress.XtraEditors.LabelControl
        Me.cmdAddAll = New DevExpress.XtraEditors.SimpleButton
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton
        Me.gdAvailProp = New DevExpress.XtraGrid.GridControl
        Me.gvAvailProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.lblAvailProp = New DevExpress.XtraEditors.LabelControl
        Me.txtDescr = New DevExpress.XtraEditors.TextEdit
        Me.txtProfile = New DevExpress.XtraEditors.TextEdit
        Me.lblDesc = New DevExpress.XtraEditors.LabelControl
        Me.lblProfile = New DevExpress.XtraEditors.LabelControl
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton
        CType(Me.pnlProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProfile.SuspendLayout()
        CType(Me.gdAssgProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAssgProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdAvailProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAvailProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProfile
        '
        Me.pnlProfile.Controls.Add(Me.cmdCreateProfile)
        Me.pnlProfile.Controls.Add(Me.cmdDown)
        Me.pnlProfile.Controls.Add(Me.cmdUp)
        Me.pnlProfile.Controls.Add(Me.cmdRemoveAll)
        Me.pnlProfile.Controls.Add(Me.cmdRemove)
        Me.pnlProfile.Controls.Add(Me.gdAssgProp)
        Me.pnlProfile.Controls.Add(Me.lblAssProp)
        Me.pnlProfile.Controls.Add(Me.cmdAddAll)
        Me.pnlProfile.Controls.Add(Me.cmdAdd)
        Me.pnlProfile.Controls.Add(Me.gdAvailProp)
        Me.pnlProfile.Controls.Add(Me.lblAvailProp)
        Me.pnlProfile.Controls.Add(Me.txtDescr)
        Me.pnlProfile.Controls.Add(Me.txtProfile)
        Me.pnlProfile.Controls.Add(Me.lblDesc)
        Me.pnlProfile.Controls.Add(Me.lblProfile)
        resources.ApplyResources(Me.pnlProfile, "pnlProfile")
        Me.pnlProfile.Name = "pnlProfile"
        '
        'cmdCreateProfile
        '
        Me.cmdCreateProfile.Image = CType(resources.GetObject("cmdCreateProfile.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.cmdCreateProfile, "cmdCreateProfile")
        Me.cmdCreateProfile.Name = "cmdCreateProfile"
        '
        'cmdDown
        '
        Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.cmdDown, "cmdDown")
        Me.cmdDown.Name = "cmdDown"
        '
        'cmdUp
        '
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.cmdUp, "cmdUp")
        Me.cmdUp.Name = "cmdUp"
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Appearance.ForeColor = CType(resources.GetObject("cmdRemoveAll.Appearance.ForeColor"), System.Drawing.Color)
        Me.cmdRemoveAll.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.cmdRemoveAll, "cmdRemoveAll")
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        '
        'cmdRemove
        '
        Me.cmdRemove.Appearance.ForeColor = CType(resources.GetObject("cmdRemove.Appearance.ForeColor"), System.Drawing.Color)
        Me.cmdRemove.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.cmdRemove, "cmdRemove")
        Me.cmdRemove.Name = "cmdRemove"
        '
        'gdAssgProp
        '
        resources.ApplyResources(Me.gdAssgProp, "gdAssgProp")
        Me.gdAssgProp.MainView = Me.gvAssgProp
        Me.gdAssgProp.Name = "gdAssgProp"
        Me.gdAssgProp.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAssgProp})
        '
        'gvAssgProp
        '
        Me.gvAssgProp.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvAssgProp.GridControl = Me.gdAssgProp
        Me.gvAssgProp.Name = "gvAssgProp"
        Me.gvAssgProp.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvAssgProp.OptionsCustomization.AllowColumnMoving = False
        Me.gvAssgProp.OptionsCustomization.AllowFilter = False
        Me.gvAssgProp.OptionsMenu.EnableColumnMenu = False
        Me.gvAssgProp.OptionsNavigation.UseTabKey = False
        Me.gvAssgProp.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvAssgProp.OptionsSelection.MultiSelect = True
        Me.gvAssgProp.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvAssgProp.OptionsView.ShowGroupPanel = False
        Me.gvAssgProp.OptionsView.ShowIndicator = False
        '
        'lblAssProp
        '
        Me.lblAssProp.Appearance.BackColor = CType(resources.GetObject("lblAssProp.Appearance.BackColor"), System.Drawing.Color)
        Me.lblAssProp.Appearance.Font = CType(resources.GetObject("lblAssProp.Appearance.Font"), System.Drawing.Font)
        resources.ApplyResources(Me.lblAssProp, "lblAssProp")
        Me.lblAssProp.Name = "lblAssProp"
        '
        'cmdAddAll
        '
        Me.cmdAddAll.Appearance.ForeColor = CType(resources.GetObject("cmdAddAll.Appearance.ForeColor"), System.Drawing.Color)
        Me.cmdAddAll.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.cmdAddAll, "cmdAddAll")
        Me.cmdAddAll.Name = "cmdAddAll"
        '
        'cmdAdd
        '
        Me.cmdAdd.Appearance.ForeColor = CType(resources.GetObject("cmdAdd.Appearance.ForeColor"), System.Drawing.Color)
        Me.cmdAdd.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.cmdAdd.Name = "cmdAdd"
        '
        'gdAvailProp
        '
        resources.ApplyResources(Me.gdAvailProp, "gdAvailProp")
        Me.gdAvailProp.MainView = Me.gvAvailProp
        Me.gdAvailProp.Name = "gdAvailProp"
        Me.gdAvailProp.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAvailProp})
        '
        'gvAvailProp
        '
        Me.gvAvailProp.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvAvailProp.GridControl = Me.gdAvailProp
        Me.gvAvailProp.Name = "gvAvailProp"
        Me.gvAvailProp.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvAvailProp.OptionsBehavior.Editable = False
        Me.gvAvailProp.OptionsCustomization.AllowColumnMoving = False
        Me.gvAvailProp.OptionsCustomization.AllowFilter = False
        Me.gvAvailProp.OptionsMenu.EnableColumnMenu = False
        Me.gvAvailProp.OptionsNavigation.UseTabKey = False
        Me.gvAvailProp.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvAvailProp.OptionsSelection.MultiSelect = True
        Me.gvAvailProp.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvAvailProp.OptionsView.ShowGroupPanel = False
        Me.gvAvailProp.OptionsView.ShowIndicator = False
        '
        'lblAvailProp
        '
        Me.lblAvailProp.Appearance.BackColor = CType(resources.GetObject("lblAvailProp.Appearance.BackColor"), System.Drawing.Color)
        Me.lblAvailProp.Appearance.Font = CType(resources.GetObject("lblAvailProp.Appearance.Font"), System.Drawing.Font)
        resources.ApplyResources(Me.lblAvailProp, "lblAvailProp")
        Me.lblAvailProp.Name = "lblAvailProp"
        '
        'txtDescr
        '
        resources.ApplyResources(Me.txtDescr, "txtDescr")
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.Properties.MaxLength = 400
        '
        'txtProfile
        '
        resources.ApplyResources(Me.txtProfile, "txtProfile")
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.Properties.Appearance.ForeColor = CType(resources.GetObject("txtProfile.Properties.Appearance.ForeColor"), System.Drawing.Color)
        Me.txtProfile.Properties.Appearance.Options.UseForeColor = True
        Me.txtProfile.Properties.MaxLength = 150
        '
        'lblDesc
        '
        Me.lblDesc.Appearance.BackColor = CType(resources.GetObject("lblDesc.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'lblProfile
        '
        Me.lblProfile.Appearance.BackColor = CType(resources.GetObject("lblProfile.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.lblProfile, "lblProfile")
        Me.lblProfile.Name = "lblProfile"
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmAddProfile
        '
        Me.AcceptButton = Me.cmdSave
        Me.Appearance.ForeColor = CType(resources.GetObject("frmAddProfile.Appearance.ForeColor"), System.Drawing.Color)
        Me.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.pnlProfile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddProfile"
        Me.ShowInTaskbar = False
        CType(Me.pnlProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProfile.ResumeLayout(False)
        Me.pnlProfile.PerformLayout()
        CType(Me.gdAssgProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAssgProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdAvailProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAvailProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
