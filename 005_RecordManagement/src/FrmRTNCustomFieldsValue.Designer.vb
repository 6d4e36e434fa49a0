<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmRTNCustomFieldsValue
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRTNCustomFieldsValue))
        Me.grpCutomFileds = New DevExpress.XtraEditors.GroupControl()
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
        Me.lbldynFileds = New DevExpress.XtraEditors.LabelControl()
        Me.lblData = New DevExpress.XtraEditors.LabelControl()
        Me.lbxDynFileds = New DevExpress.XtraEditors.ListBoxControl()
        Me.cmbData = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.rdgCF = New DevExpress.XtraEditors.RadioGroup()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.txtcustomfield = New DevExpress.XtraEditors.TextEdit()
        Me.lblCFName = New DevExpress.XtraEditors.LabelControl()
        Me.Chkrequired = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.grpCutomFileds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCutomFileds.SuspendLayout()
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatic.SuspendLayout()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlData.SuspendLayout()
        CType(Me.lbxDynFileds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdgCF.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtcustomfield.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chkrequired.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpCutomFileds
        '
        Me.grpCutomFileds.AllowHtmlText = True
        Me.grpCutomFileds.Controls.Add(Me.pnlStatic)
        Me.grpCutomFileds.Controls.Add(Me.pnlData)
        Me.grpCutomFileds.Controls.Add(Me.rdgCF)
        resources.ApplyResources(Me.grpCutomFileds, "grpCutomFileds")
        Me.grpCutomFileds.Name = "grpCutomFileds"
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
        Me.cmdDelete.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        resources.ApplyResources(Me.cmdDelete, "cmdDelete")
        Me.cmdDelete.Name = "cmdDelete"
        '
        'cmdEdit
        '
        Me.cmdEdit.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        resources.ApplyResources(Me.cmdEdit, "cmdEdit")
        Me.cmdEdit.Name = "cmdEdit"
        '
        'cmdAdd
        '
        Me.cmdAdd.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.cmdAdd.Name = "cmdAdd"
        '
        'lbxValue
        '
        Me.lbxValue.Appearance.ForeColor = System.Drawing.Color.Black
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
        Me.txtValue.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtValue.Properties.Appearance.Options.UseForeColor = True
        Me.txtValue.Properties.MaxLength = 150
        '
        'lblEnter
        '
        Me.lblEnter.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblEnter.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblEnter, "lblEnter")
        Me.lblEnter.Name = "lblEnter"
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.cmdDynDelAll)
        Me.pnlData.Controls.Add(Me.cmdDynDel)
        Me.pnlData.Controls.Add(Me.lbldynFileds)
        Me.pnlData.Controls.Add(Me.lblData)
        Me.pnlData.Controls.Add(Me.lbxDynFileds)
        Me.pnlData.Controls.Add(Me.cmbData)
        resources.ApplyResources(Me.pnlData, "pnlData")
        Me.pnlData.Name = "pnlData"
        '
        'cmdDynDelAll
        '
        Me.cmdDynDelAll.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        resources.ApplyResources(Me.cmdDynDelAll, "cmdDynDelAll")
        Me.cmdDynDelAll.Name = "cmdDynDelAll"
        '
        'cmdDynDel
        '
        Me.cmdDynDel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        resources.ApplyResources(Me.cmdDynDel, "cmdDynDel")
        Me.cmdDynDel.Name = "cmdDynDel"
        '
        'lbldynFileds
        '
        Me.lbldynFileds.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lbldynFileds.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lbldynFileds, "lbldynFileds")
        Me.lbldynFileds.Name = "lbldynFileds"
        '
        'lblData
        '
        Me.lblData.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblData.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblData, "lblData")
        Me.lblData.Name = "lblData"
        '
        'lbxDynFileds
        '
        Me.lbxDynFileds.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.lbxDynFileds, "lbxDynFileds")
        Me.lbxDynFileds.Name = "lbxDynFileds"
        Me.lbxDynFileds.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'cmbData
        '
        resources.ApplyResources(Me.cmbData, "cmbData")
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.cmbData.Properties.Appearance.Options.UseForeColor = True
        Me.cmbData.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cmbData.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cmbData.Properties.ImmediatePopup = True
        Me.cmbData.Properties.Items.AddRange(New Object() {resources.GetString("cmbData.Properties.Items"), resources.GetString("cmbData.Properties.Items1"), resources.GetString("cmbData.Properties.Items2")})
        Me.cmbData.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'rdgCF
        '
        resources.ApplyResources(Me.rdgCF, "rdgCF")
        Me.rdgCF.Name = "rdgCF"
        Me.rdgCF.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdgCF.Properties.Appearance.Options.UseBackColor = True
        Me.rdgCF.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdgCF.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("rdgCF.Properties.Items"), Object), resources.GetString("rdgCF.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(CType(resources.GetObject("rdgCF.Properties.Items2"), Object), resources.GetString("rdgCF.Properties.Items3"))})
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
        'txtcustomfield
        '
        resources.ApplyResources(Me.txtcustomfield, "txtcustomfield")
        Me.txtcustomfield.Name = "txtcustomfield"
        Me.txtcustomfield.Properties.MaxLength = 200
        '
        'lblCFName
        '
        resources.ApplyResources(Me.lblCFName, "lblCFName")
        Me.lblCFName.Name = "lblCFName"
        '
        'Chkrequired
        '
        resources.ApplyResources(Me.Chkrequired, "Chkrequired")
        Me.Chkrequired.Name = "Chkrequired"
        Me.Chkrequired.Properties.Caption = resources.GetString("Chkrequired.Properties.Caption")
        '
        'FrmRTNCustomFieldsValue
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.Chkrequired)
        Me.Controls.Add(Me.txtcustomfield)
        Me.Controls.Add(Me.lblCFName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.grpCutomFileds)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRTNCustomFieldsValue"
        Me.ShowInTaskbar = False
        CType(Me.grpCutomFileds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCutomFileds.ResumeLayout(False)
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatic.ResumeLayout(False)
        Me.pnlStatic.PerformLayout()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlData.ResumeLayout(False)
        Me.pnlData.PerformLayout()
        CType(Me.lbxDynFileds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdgCF.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtcustomfield.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chkrequired.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpCutomFileds As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlStatic As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbxValue As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents txtValue As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblEnter As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlData As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdDynDelAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDynDel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbldynFileds As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblData As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbxDynFileds As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cmbData As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents rdgCF As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents txtcustomfield As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblCFName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Chkrequired As DevExpress.XtraEditors.CheckEdit
End Class
