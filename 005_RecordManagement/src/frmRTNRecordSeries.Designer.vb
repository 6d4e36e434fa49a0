<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNRecordSeries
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNRecordSeries))
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.grpRtnDuration = New DevExpress.XtraEditors.GroupControl()
        Me.LkpDurationType = New DevExpress.XtraEditors.LookUpEdit()
        Me.spnDuration = New DevExpress.XtraEditors.SpinEdit()
        Me.lblRtnRecords = New DevExpress.XtraEditors.LabelControl()
        Me.ChkAllowDateEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.grpRecordSeries = New DevExpress.XtraEditors.GroupControl()
        Me.txtDesc = New DevExpress.XtraEditors.MemoEdit()
        Me.lblDesc = New DevExpress.XtraEditors.LabelControl()
        Me.txtTitle = New DevExpress.XtraEditors.TextEdit()
        Me.lblTitle = New DevExpress.XtraEditors.LabelControl()
        Me.grpOuter = New DevExpress.XtraEditors.GroupControl()
        Me.grpRtnDepends = New DevExpress.XtraEditors.GroupControl()
        Me.pnlAuto = New DevExpress.XtraEditors.PanelControl()
        Me.hlAdd = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.tknProfPropList = New DevExpress.XtraEditors.TokenEdit()
        Me.cmbAutoRetentType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.pnlManual = New DevExpress.XtraEditors.PanelControl()
        Me.lblMaxchar = New DevExpress.XtraEditors.LabelControl()
        Me.txtBasedate = New DevExpress.XtraEditors.TextEdit()
        Me.chkRequired = New DevExpress.XtraEditors.CheckEdit()
        Me.lblBasedateLabel = New DevExpress.XtraEditors.LabelControl()
        Me.rdgRetDepOn = New DevExpress.XtraEditors.RadioGroup()
        CType(Me.grpRtnDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRtnDuration.SuspendLayout()
        CType(Me.LkpDurationType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnDuration.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkAllowDateEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRecordSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRecordSeries.SuspendLayout()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpOuter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOuter.SuspendLayout()
        CType(Me.grpRtnDepends, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRtnDepends.SuspendLayout()
        CType(Me.pnlAuto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAuto.SuspendLayout()
        CType(Me.tknProfPropList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbAutoRetentType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlManual, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlManual.SuspendLayout()
        CType(Me.txtBasedate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRequired.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdgRetDepOn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdClose, "cmdClose")
        Me.cmdClose.Name = "cmdClose"
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'grpRtnDuration
        '
        Me.grpRtnDuration.AllowHtmlText = True
        Me.grpRtnDuration.Controls.Add(Me.LkpDurationType)
        Me.grpRtnDuration.Controls.Add(Me.spnDuration)
        Me.grpRtnDuration.Controls.Add(Me.lblRtnRecords)
        resources.ApplyResources(Me.grpRtnDuration, "grpRtnDuration")
        Me.grpRtnDuration.Name = "grpRtnDuration"
        '
        'LkpDurationType
        '
        resources.ApplyResources(Me.LkpDurationType, "LkpDurationType")
        Me.LkpDurationType.Name = "LkpDurationType"
        Me.LkpDurationType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LkpDurationType.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'spnDuration
        '
        resources.ApplyResources(Me.spnDuration, "spnDuration")
        Me.spnDuration.Name = "spnDuration"
        Me.spnDuration.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spnDuration.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.spnDuration.Properties.IsFloatValue = False
        Me.spnDuration.Properties.Mask.EditMask = resources.GetString("spnDuration.Properties.Mask.EditMask")
        Me.spnDuration.Properties.MaxValue = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.spnDuration.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblRtnRecords
        '
        Me.lblRtnRecords.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRtnRecords.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblRtnRecords, "lblRtnRecords")
        Me.lblRtnRecords.Name = "lblRtnRecords"
        '
        'ChkAllowDateEdit
        '
        resources.ApplyResources(Me.ChkAllowDateEdit, "ChkAllowDateEdit")
        Me.ChkAllowDateEdit.Name = "ChkAllowDateEdit"
        Me.ChkAllowDateEdit.Properties.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ChkAllowDateEdit.Properties.Appearance.Options.UseTextOptions = True
        Me.ChkAllowDateEdit.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.ChkAllowDateEdit.Properties.AutoHeight = CType(resources.GetObject("ChkAllowDateEdit.Properties.AutoHeight"), Boolean)
        Me.ChkAllowDateEdit.Properties.Caption = resources.GetString("ChkAllowDateEdit.Properties.Caption")
        '
        'grpRecordSeries
        '
        Me.grpRecordSeries.AllowHtmlText = True
        Me.grpRecordSeries.Controls.Add(Me.txtDesc)
        Me.grpRecordSeries.Controls.Add(Me.lblDesc)
        Me.grpRecordSeries.Controls.Add(Me.txtTitle)
        Me.grpRecordSeries.Controls.Add(Me.lblTitle)
        resources.ApplyResources(Me.grpRecordSeries, "grpRecordSeries")
        Me.grpRecordSeries.Name = "grpRecordSeries"
        '
        'txtDesc
        '
        resources.ApplyResources(Me.txtDesc, "txtDesc")
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'lblDesc
        '
        Me.lblDesc.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDesc.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtTitle.Properties.Appearance.Options.UseForeColor = True
        Me.txtTitle.Properties.MaxLength = 150
        '
        'lblTitle
        '
        Me.lblTitle.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'grpOuter
        '
        Me.grpOuter.AppearanceCaption.Font = CType(resources.GetObject("grpOuter.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpOuter.AppearanceCaption.Options.UseFont = True
        Me.grpOuter.Controls.Add(Me.grpRtnDepends)
        Me.grpOuter.Controls.Add(Me.grpRecordSeries)
        Me.grpOuter.Controls.Add(Me.grpRtnDuration)
        Me.grpOuter.Controls.Add(Me.ChkAllowDateEdit)
        resources.ApplyResources(Me.grpOuter, "grpOuter")
        Me.grpOuter.Name = "grpOuter"
        Me.grpOuter.ShowCaption = False
        '
        'grpRtnDepends
        '
        Me.grpRtnDepends.AllowHtmlText = True
        Me.grpRtnDepends.Controls.Add(Me.pnlAuto)
        Me.grpRtnDepends.Controls.Add(Me.pnlManual)
        Me.grpRtnDepends.Controls.Add(Me.rdgRetDepOn)
        resources.ApplyResources(Me.grpRtnDepends, "grpRtnDepends")
        Me.grpRtnDepends.Name = "grpRtnDepends"
        '
        'pnlAuto
        '
        Me.pnlAuto.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlAuto.Controls.Add(Me.hlAdd)
        Me.pnlAuto.Controls.Add(Me.tknProfPropList)
        Me.pnlAuto.Controls.Add(Me.cmbAutoRetentType)
        resources.ApplyResources(Me.pnlAuto, "pnlAuto")
        Me.pnlAuto.Name = "pnlAuto"
        '
        'hlAdd
        '
        Me.hlAdd.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.hlAdd, "hlAdd")
        Me.hlAdd.Name = "hlAdd"
        '
        'tknProfPropList
        '
        resources.ApplyResources(Me.tknProfPropList, "tknProfPropList")
        Me.tknProfPropList.Name = "tknProfPropList"
        Me.tknProfPropList.Properties.AutoHeightMode = DevExpress.XtraEditors.TokenEditAutoHeightMode.Expand
        Me.tknProfPropList.Properties.DropDownShowMode = DevExpress.XtraEditors.TokenEditDropDownShowMode.Regular
        Me.tknProfPropList.Properties.EditMode = DevExpress.XtraEditors.TokenEditMode.Manual
        Me.tknProfPropList.Properties.ReadOnly = True
        Me.tknProfPropList.Properties.Separators.AddRange(New String() {","})
        '
        'cmbAutoRetentType
        '
        resources.ApplyResources(Me.cmbAutoRetentType, "cmbAutoRetentType")
        Me.cmbAutoRetentType.Name = "cmbAutoRetentType"
        Me.cmbAutoRetentType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cmbAutoRetentType.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cmbAutoRetentType.Properties.Items.AddRange(New Object() {resources.GetString("cmbAutoRetentType.Properties.Items"), resources.GetString("cmbAutoRetentType.Properties.Items1")})
        Me.cmbAutoRetentType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'pnlManual
        '
        Me.pnlManual.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlManual.Controls.Add(Me.lblMaxchar)
        Me.pnlManual.Controls.Add(Me.txtBasedate)
        Me.pnlManual.Controls.Add(Me.chkRequired)
        Me.pnlManual.Controls.Add(Me.lblBasedateLabel)
        resources.ApplyResources(Me.pnlManual, "pnlManual")
        Me.pnlManual.Name = "pnlManual"
        '
        'lblMaxchar
        '
        Me.lblMaxchar.AllowHtmlString = True
        Me.lblMaxchar.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblMaxchar.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblMaxchar, "lblMaxchar")
        Me.lblMaxchar.Name = "lblMaxchar"
        '
        'txtBasedate
        '
        resources.ApplyResources(Me.txtBasedate, "txtBasedate")
        Me.txtBasedate.Name = "txtBasedate"
        Me.txtBasedate.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtBasedate.Properties.Appearance.Options.UseForeColor = True
        Me.txtBasedate.Properties.MaxLength = 25
        '
        'chkRequired
        '
        resources.ApplyResources(Me.chkRequired, "chkRequired")
        Me.chkRequired.Name = "chkRequired"
        Me.chkRequired.Properties.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.chkRequired.Properties.Appearance.Options.UseTextOptions = True
        Me.chkRequired.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.chkRequired.Properties.AutoHeight = CType(resources.GetObject("chkRequired.Properties.AutoHeight"), Boolean)
        Me.chkRequired.Properties.Caption = resources.GetString("chkRequired.Properties.Caption")
        '
        'lblBasedateLabel
        '
        Me.lblBasedateLabel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblBasedateLabel.Appearance.Options.UseBackColor = True
        Me.lblBasedateLabel.Appearance.Options.UseTextOptions = True
        Me.lblBasedateLabel.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        resources.ApplyResources(Me.lblBasedateLabel, "lblBasedateLabel")
        Me.lblBasedateLabel.Name = "lblBasedateLabel"
        '
        'rdgRetDepOn
        '
        resources.ApplyResources(Me.rdgRetDepOn, "rdgRetDepOn")
        Me.rdgRetDepOn.Name = "rdgRetDepOn"
        Me.rdgRetDepOn.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdgRetDepOn.Properties.Appearance.Options.UseBackColor = True
        Me.rdgRetDepOn.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdgRetDepOn.Properties.Columns = 1
        Me.rdgRetDepOn.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgRetDepOn.Properties.Items"), resources.GetString("rdgRetDepOn.Properties.Items1"), CType(resources.GetObject("rdgRetDepOn.Properties.Items2"), Boolean), resources.GetString("rdgRetDepOn.Properties.Items3")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgRetDepOn.Properties.Items4"), resources.GetString("rdgRetDepOn.Properties.Items5"), CType(resources.GetObject("rdgRetDepOn.Properties.Items6"), Boolean), resources.GetString("rdgRetDepOn.Properties.Items7"))})
        '
        'frmRTNRecordSeries
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdClose
        Me.Controls.Add(Me.grpOuter)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNRecordSeries"
        Me.ShowInTaskbar = False
        CType(Me.grpRtnDuration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRtnDuration.ResumeLayout(False)
        Me.grpRtnDuration.PerformLayout()
        CType(Me.LkpDurationType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnDuration.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChkAllowDateEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpRecordSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecordSeries.ResumeLayout(False)
        Me.grpRecordSeries.PerformLayout()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpOuter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOuter.ResumeLayout(False)
        CType(Me.grpRtnDepends, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRtnDepends.ResumeLayout(False)
        CType(Me.pnlAuto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAuto.ResumeLayout(False)
        Me.pnlAuto.PerformLayout()
        CType(Me.tknProfPropList.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbAutoRetentType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlManual, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlManual.ResumeLayout(False)
        Me.pnlManual.PerformLayout()
        CType(Me.txtBasedate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRequired.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdgRetDepOn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpRtnDuration As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblRtnRecords As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ChkAllowDateEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents grpRecordSeries As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtTitle As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDesc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents spnDuration As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LkpDurationType As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents grpOuter As DevExpress.XtraEditors.GroupControl
    Dim strRSID As String
    Dim strRSParentID As String
    Friend WithEvents grpRtnDepends As DevExpress.XtraEditors.GroupControl
    Friend WithEvents pnlAuto As DevExpress.XtraEditors.PanelControl
    Friend WithEvents hlAdd As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents tknProfPropList As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents cmbAutoRetentType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents pnlManual As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblMaxchar As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtBasedate As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkRequired As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblBasedateLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rdgRetDepOn As DevExpress.XtraEditors.RadioGroup
    Dim blnChild As Boolean
End Class
