<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserConfig))
        Me.gdUser = New DevExpress.XtraGrid.GridControl()
        Me.gvUser = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancle = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.btnDel = New DevExpress.XtraEditors.SimpleButton()
        Me.lblMsg = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.pnl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.hpclickhere = New DevExpress.XtraEditors.HyperLinkEdit()
        CType(Me.gdUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.pnl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl1.SuspendLayout()
        CType(Me.hpclickhere.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gdUser
        '
        resources.ApplyResources(Me.gdUser, "gdUser")
        Me.gdUser.MainView = Me.gvUser
        Me.gdUser.Name = "gdUser"
        Me.gdUser.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUser})
        '
        'gvUser
        '
        Me.gvUser.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.gvUser.GridControl = Me.gdUser
        Me.gvUser.Name = "gvUser"
        Me.gvUser.OptionsCustomization.AllowColumnMoving = False
        Me.gvUser.OptionsCustomization.AllowFilter = False
        Me.gvUser.OptionsCustomization.AllowGroup = False
        Me.gvUser.OptionsCustomization.AllowQuickHideColumns = False
        Me.gvUser.OptionsFilter.AllowColumnMRUFilterList = False
        Me.gvUser.OptionsFilter.AllowFilterEditor = False
        Me.gvUser.OptionsFilter.AllowMRUFilterList = False
        Me.gvUser.OptionsMenu.EnableColumnMenu = False
        Me.gvUser.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvUser.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvUser.OptionsView.ShowGroupExpandCollapseButtons = False
        Me.gvUser.OptionsView.ShowGroupPanel = False
        Me.gvUser.OptionsView.ShowIndicator = False
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'btnCancle
        '
        resources.ApplyResources(Me.btnCancle, "btnCancle")
        Me.btnCancle.Name = "btnCancle"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.gdUser)
        resources.ApplyResources(Me.PanelControl1, "PanelControl1")
        Me.PanelControl1.Name = "PanelControl1"
        '
        'btnDel
        '
        Me.btnDel.Image = My.Resources.cross_script
        resources.ApplyResources(Me.btnDel, "btnDel")
        Me.btnDel.Name = "btnDel"
        '
        'lblMsg
        '
        resources.ApplyResources(Me.lblMsg, "lblMsg")
        Me.lblMsg.Name = "lblMsg"
        '
        'LabelControl1
        '
        Me.LabelControl1.AllowHtmlString = True
        Me.LabelControl1.Appearance.BackColor = CType(resources.GetObject("LabelControl1.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'pnl1
        '
        Me.pnl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnl1.Controls.Add(Me.LabelControl2)
        Me.pnl1.Controls.Add(Me.hpclickhere)
        Me.pnl1.Controls.Add(Me.LabelControl1)
        resources.ApplyResources(Me.pnl1, "pnl1")
        Me.pnl1.Name = "pnl1"
        '
        'LabelControl2
        '
        Me.LabelControl2.AllowHtmlString = True
        Me.LabelControl2.Appearance.BackColor = CType(resources.GetObject("LabelControl2.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'hpclickhere
        '
        resources.ApplyResources(Me.hpclickhere, "hpclickhere")
        Me.hpclickhere.MinimumSize = New System.Drawing.Size(0, 16)
        Me.hpclickhere.Name = "hpclickhere"
        Me.hpclickhere.Properties.Appearance.BackColor = CType(resources.GetObject("hpclickhere.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.hpclickhere.Properties.Appearance.Font = CType(resources.GetObject("hpclickhere.Properties.Appearance.Font"), System.Drawing.Font)
        Me.hpclickhere.Properties.Appearance.Options.UseBackColor = True
        Me.hpclickhere.Properties.Appearance.Options.UseFont = True
        Me.hpclickhere.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'frmUserConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.btnCancle)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserConfig"
        CType(Me.gdUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.pnl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl1.ResumeLayout(False)
        Me.pnl1.PerformLayout()
        CType(Me.hpclickhere.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gdUser As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvUser As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancle As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnDel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblMsg As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hpclickhere As DevExpress.XtraEditors.HyperLinkEdit
End Class
