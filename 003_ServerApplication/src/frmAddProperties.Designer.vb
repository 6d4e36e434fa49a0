<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddProperties
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddProperties))
        Me.lblPropertyName = New DevExpress.XtraEditors.LabelControl()
        Me.lblDesc = New DevExpress.XtraEditors.LabelControl()
        Me.txtProperty = New DevExpress.XtraEditors.TextEdit()
        Me.txtDesc = New DevExpress.XtraEditors.TextEdit()
        Me.grpProperty = New DevExpress.XtraEditors.GroupControl()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlStatic = New DevExpress.XtraEditors.PanelControl()
        Me.cmdDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEdit = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.lbxValue = New DevExpress.XtraEditors.ListBoxControl()
        Me.txtValue = New DevExpress.XtraEditors.TextEdit()
        Me.lblEnter = New DevExpress.XtraEditors.LabelControl()
        Me.pnlData = New DevExpress.XtraEditors.PanelControl()
        Me.cmdDynDelAll = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDynDel = New DevExpress.XtraEditors.SimpleButton()
        Me.lbldynProp = New DevExpress.XtraEditors.LabelControl()
        Me.lblData = New DevExpress.XtraEditors.LabelControl()
        Me.lbxDynProp = New DevExpress.XtraEditors.ListBoxControl()
        Me.cmbData = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.rdgprop = New DevExpress.XtraEditors.RadioGroup()
        CType(Me.txtProperty.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProperty.SuspendLayout()
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatic.SuspendLayout()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlData.SuspendLayout()
        CType(Me.lbxDynProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdgprop.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPropertyName
        '
        resources.ApplyResources(Me.lblPropertyName, "lblPropertyName")
        Me.lblPropertyName.Name = "lblPropertyName"
        '
        'lblDesc
        '
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'txtProperty
        '
        resources.ApplyResources(Me.txtProperty, "txtProperty")
        Me.txtProperty.Name = "txtProperty"
        Me.txtProperty.Properties.MaxLength = 200
        '
        'txtDesc
        '
        resources.ApplyResources(Me.txtDesc, "txtDesc")
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Properties.MaxLength = 450
        '
        'grpProperty
        '
        Me.grpProperty.Controls.Add(Me.cmdCancel)
        Me.grpProperty.Controls.Add(Me.cmdSave)
        Me.grpProperty.Controls.Add(Me.pnlStatic)
        Me.grpProperty.Controls.Add(Me.pnlData)
        Me.grpProperty.Controls.Add(Me.rdgprop)
        resources.ApplyResources(Me.grpProperty, "grpProperty")
        Me.grpProperty.Name = "grpProperty"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'pnlStatic
        '
        Me.pnlStatic.Controls.Add(Me.cmdDelete)
        Me.pnlStatic.Controls.Add(Me.cmdEdit)
        Me.pnlStatic.Controls.Add(Me.cmdAdd)
        Me.pnlStatic.Controls.Add(Me.lbxValue)
        Me.pnlStatic.Controls.Add(Me.txtValue)
        Me.pnlStatic.Controls.Add(Me.lblEnter)
        resources.ApplyResources(Me.pnlStatic, "pnlStatic")
        Me.pnlStatic.Name = "pnlStatic"
        '
        'cmdDelete
        '
        resources.ApplyResources(Me.cmdDelete, "cmdDelete")
        Me.cmdDelete.Name = "cmdDelete"
        '
        'cmdEdit
        '
        resources.ApplyResources(Me.cmdEdit, "cmdEdit")
        Me.cmdEdit.Name = "cmdEdit"
        '
        'cmdAdd
        '
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.cmdAdd.Name = "cmdAdd"
        '
        'lbxValue
        '
        Me.lbxValue.Appearance.ForeColor = CType(resources.GetObject("lbxValue.Appearance.ForeColor"), System.Drawing.Color)
        Me.lbxValue.Appearance.Options.UseForeColor = True
        Me.lbxValue.ItemHeight = 16
        resources.ApplyResources(Me.lbxValue, "lbxValue")
        Me.lbxValue.Name = "lbxValue"
        Me.lbxValue.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'txtValue
        '
        resources.ApplyResources(Me.txtValue, "txtValue")
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Properties.Appearance.ForeColor = CType(resources.GetObject("txtValue.Properties.Appearance.ForeColor"), System.Drawing.Color)
        Me.txtValue.Properties.Appearance.Options.UseForeColor = True
        Me.txtValue.Properties.MaxLength = 150
        '
        'lblEnter
        '
        Me.lblEnter.Appearance.BackColor = CType(resources.GetObject("lblEnter.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.lblEnter, "lblEnter")
        Me.lblEnter.Name = "lblEnter"
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.cmdDynDelAll)
        Me.pnlData.Controls.Add(Me.cmdDynDel)
        Me.pnlData.Controls.Add(Me.lbldynProp)
        Me.pnlData.Controls.Add(Me.lblData)
        Me.pnlData.Controls.Add(Me.lbxDynProp)
        Me.pnlData.Controls.Add(Me.cmbData)
        resources.ApplyResources(Me.pnlData, "pnlData")
        Me.pnlData.Name = "pnlData"
        '
        'cmdDynDelAll
        '
        resources.ApplyResources(Me.cmdDynDelAll, "cmdDynDelAll")
        Me.cmdDynDelAll.Name = "cmdDynDelAll"
        '
        'cmdDynDel
        '
        resources.ApplyResources(Me.cmdDynDel, "cmdDynDel")
        Me.cmdDynDel.Name = "cmdDynDel"
        '
        'lbldynProp
        '
        Me.lbldynProp.Appearance.BackColor = CType(resources.GetObject("lbldynProp.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.lbldynProp, "lbldynProp")
        Me.lbldynProp.Name = "lbldynProp"
        '
        'lblData
        '
        Me.lblData.Appearance.BackColor = CType(resources.GetObject("lblData.Appearance.BackColor"), System.Drawing.Color)
        resources.ApplyResources(Me.lblData, "lblData")
        Me.lblData.Name = "lblData"
        '
        'lbxDynProp
        '
        resources.ApplyResources(Me.lbxDynProp, "lbxDynProp")
        Me.lbxDynProp.Name = "lbxDynProp"
        Me.lbxDynProp.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'cmbData
        '
        resources.ApplyResources(Me.cmbData, "cmbData")
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Properties.Appearance.ForeColor = CType(resources.GetObject("cmbData.Properties.Appearance.ForeColor"), System.Drawing.Color)
        Me.cmbData.Properties.Appearance.Options.UseForeColor = True
        Me.cmbData.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cmbData.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cmbData.Properties.ImmediatePopup = True
        Me.cmbData.Properties.Items.AddRange(New Object() {resources.GetString("cmbData.Properties.Items")})
        Me.cmbData.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'rdgprop
        '
        resources.ApplyResources(Me.rdgprop, "rdgprop")
        Me.rdgprop.Name = "rdgprop"
        Me.rdgprop.Properties.Appearance.BackColor = CType(resources.GetObject("rdgprop.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.rdgprop.Properties.Appearance.Options.UseBackColor = True
        Me.rdgprop.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdgprop.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgprop.Properties.Items"), resources.GetString("rdgprop.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgprop.Properties.Items2"), resources.GetString("rdgprop.Properties.Items3"))})
        '
        'frmAddProperties
        '
        Me.AcceptButton = Me.cmdSave
        Me.Appearance.ForeColor = CType(resources.GetObject("frmAddProperties.Appearance.ForeColor"), System.Drawing.Color)
        Me.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.grpProperty)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.txtProperty)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblPropertyName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddProperties"
        Me.ShowInTaskbar = False
        CType(Me.txtProperty.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProperty.ResumeLayout(False)
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatic.ResumeLayout(False)
        Me.pnlStatic.PerformLayout()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlData.ResumeLayout(False)
        Me.pnlData.PerformLayout()
        CType(Me.lbxDynProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdgprop.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblPropertyName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtProperty As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpProperty As DevExpress.XtraEditors.GroupControl
    Friend WithEvents pnlData As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblData As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbData As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents pnlStatic As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblEnter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtValue As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbxValue As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbxDynProp As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents lbldynProp As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rdgprop As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cmdDynDelAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDynDel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
End Class
