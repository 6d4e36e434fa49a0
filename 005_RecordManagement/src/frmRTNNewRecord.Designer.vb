Partial Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNNewRecord))
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.grpNewRecord = New DevExpress.XtraEditors.GroupControl()
        Me.pnlButtons = New DevExpress.XtraEditors.PanelControl()
        Me.cmdPrevious = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemoveAll = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNext = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCheckInOut = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlRadioButton = New DevExpress.XtraEditors.PanelControl()
        Me.rbnApplySubFileFolders = New DevExpress.XtraEditors.RadioGroup()
        Me.pnlTop = New DevExpress.XtraEditors.PanelControl()
        Me.pnlNewRecord = New DevExpress.XtraEditors.PanelControl()
        Me.lblAutoBaseDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblAutoBaseDateLable = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSearchRecord = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRecordTypeValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblRecordType = New DevExpress.XtraEditors.LabelControl()
        Me.txtVolume = New DevExpress.XtraEditors.TextEdit()
        Me.lblVolume = New DevExpress.XtraEditors.LabelControl()
        Me.lblCoUserValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblDueDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblDueDate = New DevExpress.XtraEditors.LabelControl()
        Me.lblCheckOut = New DevExpress.XtraEditors.LabelControl()
        Me.txtRecordID = New DevExpress.XtraEditors.TextEdit()
        Me.lblId = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSaveToRecord = New DevExpress.XtraEditors.ButtonEdit()
        Me.lblRecSeries = New DevExpress.XtraEditors.LabelControl()
        Me.Label6 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSeriesDesc = New DevExpress.XtraEditors.MemoEdit()
        Me.lblSeriesDesc = New DevExpress.XtraEditors.LabelControl()
        Me.txtRecDesc = New DevExpress.XtraEditors.TextEdit()
        Me.CmdRecordSeriesSelect = New DevExpress.XtraEditors.SimpleButton()
        Me.ldlRecDesc = New DevExpress.XtraEditors.LabelControl()
        Me.lblRTNDurationValue = New DevExpress.XtraEditors.LabelControl()
        Me.txtName = New DevExpress.XtraEditors.TextEdit()
        Me.lblBasedate = New DevExpress.XtraEditors.LabelControl()
        Me.lblName = New DevExpress.XtraEditors.LabelControl()
        Me.lblDispDate = New DevExpress.XtraEditors.LabelControl()
        Me.lkpRecordSeries = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblRTNDuration = New DevExpress.XtraEditors.LabelControl()
        Me.dtEditBasedate = New DevExpress.XtraEditors.DateEdit()
        Me.txtDispdate = New DevExpress.XtraEditors.TextEdit()
        Me.pnlHold = New DevExpress.XtraEditors.PanelControl()
        Me.LkpHoldtype = New DevExpress.XtraEditors.LookUpEdit()
        Me.txtHoldReason = New DevExpress.XtraEditors.MemoEdit()
        Me.lblHoldReason = New DevExpress.XtraEditors.LabelControl()
        Me.lblHoldType = New DevExpress.XtraEditors.LabelControl()
        Me.grpFields = New DevExpress.XtraEditors.GroupControl()
        Me.CustomFieldsCtrl = New CustomFieldsControl.CustomFieldsControl()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpNewRecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNewRecord.SuspendLayout()
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        CType(Me.pnlRadioButton, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRadioButton.SuspendLayout()
        CType(Me.rbnApplySubFileFolders.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        CType(Me.pnlNewRecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNewRecord.SuspendLayout()
        CType(Me.txtVolume.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRecordID.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSaveToRecord.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSeriesDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRecDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lkpRecordSeries.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEditBasedate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEditBasedate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDispdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlHold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHold.SuspendLayout()
        CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHoldReason.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Tag = "2"
        '
        'grpNewRecord
        '
        Me.grpNewRecord.AppearanceCaption.Font = CType(resources.GetObject("grpNewRecord.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpNewRecord.AppearanceCaption.Options.UseFont = True
        Me.grpNewRecord.Controls.Add(Me.pnlButtons)
        Me.grpNewRecord.Controls.Add(Me.pnlRadioButton)
        Me.grpNewRecord.Controls.Add(Me.pnlTop)
        resources.ApplyResources(Me.grpNewRecord, "grpNewRecord")
        Me.grpNewRecord.Name = "grpNewRecord"
        Me.grpNewRecord.ShowCaption = False
        '
        'pnlButtons
        '
        Me.pnlButtons.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlButtons.Controls.Add(Me.cmdPrevious)
        Me.pnlButtons.Controls.Add(Me.btnRemoveAll)
        Me.pnlButtons.Controls.Add(Me.cmdNext)
        Me.pnlButtons.Controls.Add(Me.cmdCheckInOut)
        Me.pnlButtons.Controls.Add(Me.cmdSave)
        Me.pnlButtons.Controls.Add(Me.cmdRemove)
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.Name = "pnlButtons"
        '
        'cmdPrevious
        '
        resources.ApplyResources(Me.cmdPrevious, "cmdPrevious")
        Me.cmdPrevious.Name = "cmdPrevious"
        '
        'btnRemoveAll
        '
        resources.ApplyResources(Me.btnRemoveAll, "btnRemoveAll")
        Me.btnRemoveAll.Name = "btnRemoveAll"
        '
        'cmdNext
        '
        resources.ApplyResources(Me.cmdNext, "cmdNext")
        Me.cmdNext.Name = "cmdNext"
        '
        'cmdCheckInOut
        '
        resources.ApplyResources(Me.cmdCheckInOut, "cmdCheckInOut")
        Me.cmdCheckInOut.Name = "cmdCheckInOut"
        '
        'cmdRemove
        '
        resources.ApplyResources(Me.cmdRemove, "cmdRemove")
        Me.cmdRemove.Name = "cmdRemove"
        '
        'pnlRadioButton
        '
        Me.pnlRadioButton.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlRadioButton.Controls.Add(Me.rbnApplySubFileFolders)
        resources.ApplyResources(Me.pnlRadioButton, "pnlRadioButton")
        Me.pnlRadioButton.Name = "pnlRadioButton"
        '
        'rbnApplySubFileFolders
        '
        resources.ApplyResources(Me.rbnApplySubFileFolders, "rbnApplySubFileFolders")
        Me.rbnApplySubFileFolders.Name = "rbnApplySubFileFolders"
        Me.rbnApplySubFileFolders.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbnApplySubFileFolders.Properties.Appearance.Options.UseBackColor = True
        Me.rbnApplySubFileFolders.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbnApplySubFileFolders.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rbnApplySubFileFolders.Properties.Items"), resources.GetString("rbnApplySubFileFolders.Properties.Items1"), CType(resources.GetObject("rbnApplySubFileFolders.Properties.Items2"), Boolean), resources.GetString("rbnApplySubFileFolders.Properties.Items3")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rbnApplySubFileFolders.Properties.Items4"), resources.GetString("rbnApplySubFileFolders.Properties.Items5"), CType(resources.GetObject("rbnApplySubFileFolders.Properties.Items6"), Boolean), resources.GetString("rbnApplySubFileFolders.Properties.Items7"))})
        '
        'pnlTop
        '
        Me.pnlTop.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlTop.Controls.Add(Me.pnlNewRecord)
        Me.pnlTop.Controls.Add(Me.pnlHold)
        Me.pnlTop.Controls.Add(Me.grpFields)
        resources.ApplyResources(Me.pnlTop, "pnlTop")
        Me.pnlTop.Name = "pnlTop"
        '
        'pnlNewRecord
        '
        Me.pnlNewRecord.Controls.Add(Me.lblAutoBaseDateValue)
        Me.pnlNewRecord.Controls.Add(Me.lblAutoBaseDateLable)
        Me.pnlNewRecord.Controls.Add(Me.cmdSearchRecord)
        Me.pnlNewRecord.Controls.Add(Me.lblRecordTypeValue)
        Me.pnlNewRecord.Controls.Add(Me.lblRecordType)
        Me.pnlNewRecord.Controls.Add(Me.txtVolume)
        Me.pnlNewRecord.Controls.Add(Me.lblVolume)
        Me.pnlNewRecord.Controls.Add(Me.lblCoUserValue)
        Me.pnlNewRecord.Controls.Add(Me.lblDueDateValue)
        Me.pnlNewRecord.Controls.Add(Me.lblDueDate)
        Me.pnlNewRecord.Controls.Add(Me.lblCheckOut)
        Me.pnlNewRecord.Controls.Add(Me.txtRecordID)
        Me.pnlNewRecord.Controls.Add(Me.lblId)
        Me.pnlNewRecord.Controls.Add(Me.cmdSaveToRecord)
        Me.pnlNewRecord.Controls.Add(Me.lblRecSeries)
        Me.pnlNewRecord.Controls.Add(Me.Label6)
        Me.pnlNewRecord.Controls.Add(Me.txtSeriesDesc)
        Me.pnlNewRecord.Controls.Add(Me.lblSeriesDesc)
        Me.pnlNewRecord.Controls.Add(Me.txtRecDesc)
        Me.pnlNewRecord.Controls.Add(Me.CmdRecordSeriesSelect)
        Me.pnlNewRecord.Controls.Add(Me.ldlRecDesc)
        Me.pnlNewRecord.Controls.Add(Me.lblRTNDurationValue)
        Me.pnlNewRecord.Controls.Add(Me.txtName)
        Me.pnlNewRecord.Controls.Add(Me.lblBasedate)
        Me.pnlNewRecord.Controls.Add(Me.lblName)
        Me.pnlNewRecord.Controls.Add(Me.lblDispDate)
        Me.pnlNewRecord.Controls.Add(Me.lkpRecordSeries)
        Me.pnlNewRecord.Controls.Add(Me.lblRTNDuration)
        Me.pnlNewRecord.Controls.Add(Me.dtEditBasedate)
        Me.pnlNewRecord.Controls.Add(Me.txtDispdate)
        resources.ApplyResources(Me.pnlNewRecord, "pnlNewRecord")
        Me.pnlNewRecord.Name = "pnlNewRecord"
        '
        'lblAutoBaseDateValue
        '
        Me.lblAutoBaseDateValue.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblAutoBaseDateValue.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblAutoBaseDateValue, "lblAutoBaseDateValue")
        Me.lblAutoBaseDateValue.Name = "lblAutoBaseDateValue"
        '
        'lblAutoBaseDateLable
        '
        Me.lblAutoBaseDateLable.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblAutoBaseDateLable.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblAutoBaseDateLable, "lblAutoBaseDateLable")
        Me.lblAutoBaseDateLable.Name = "lblAutoBaseDateLable"
        '
        'cmdSearchRecord
        '
        Me.cmdSearchRecord.ImageOptions.Image = CType(resources.GetObject("cmdSearchRecord.ImageOptions.Image"), System.Drawing.Image)
        resources.ApplyResources(Me.cmdSearchRecord, "cmdSearchRecord")
        Me.cmdSearchRecord.Name = "cmdSearchRecord"
        '
        'lblRecordTypeValue
        '
        Me.lblRecordTypeValue.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRecordTypeValue.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblRecordTypeValue, "lblRecordTypeValue")
        Me.lblRecordTypeValue.Name = "lblRecordTypeValue"
        '
        'lblRecordType
        '
        Me.lblRecordType.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRecordType.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblRecordType, "lblRecordType")
        Me.lblRecordType.Name = "lblRecordType"
        '
        'txtVolume
        '
        resources.ApplyResources(Me.txtVolume, "txtVolume")
        Me.txtVolume.Name = "txtVolume"
        Me.txtVolume.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtVolume.Properties.Appearance.Options.UseForeColor = True
        Me.txtVolume.Properties.MaxLength = 150
        '
        'lblVolume
        '
        Me.lblVolume.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblVolume.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblVolume, "lblVolume")
        Me.lblVolume.Name = "lblVolume"
        '
        'lblCoUserValue
        '
        Me.lblCoUserValue.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblCoUserValue.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblCoUserValue, "lblCoUserValue")
        Me.lblCoUserValue.Name = "lblCoUserValue"
        '
        'lblDueDateValue
        '
        Me.lblDueDateValue.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDueDateValue.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblDueDateValue, "lblDueDateValue")
        Me.lblDueDateValue.Name = "lblDueDateValue"
        '
        'lblDueDate
        '
        Me.lblDueDate.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDueDate.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblDueDate, "lblDueDate")
        Me.lblDueDate.Name = "lblDueDate"
        '
        'lblCheckOut
        '
        Me.lblCheckOut.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblCheckOut.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblCheckOut, "lblCheckOut")
        Me.lblCheckOut.Name = "lblCheckOut"
        '
        'txtRecordID
        '
        resources.ApplyResources(Me.txtRecordID, "txtRecordID")
        Me.txtRecordID.Name = "txtRecordID"
        Me.txtRecordID.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtRecordID.Properties.Appearance.Options.UseForeColor = True
        Me.txtRecordID.Properties.ExportMode = DevExpress.XtraEditors.Repository.ExportMode.Value
        Me.txtRecordID.Properties.MaxLength = 15
        Me.txtRecordID.Properties.ReadOnly = True
        '
        'lblId
        '
        Me.lblId.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblId.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblId, "lblId")
        Me.lblId.Name = "lblId"
        '
        'cmdSaveToRecord
        '
        resources.ApplyResources(Me.cmdSaveToRecord, "cmdSaveToRecord")
        Me.cmdSaveToRecord.Name = "cmdSaveToRecord"
        Me.cmdSaveToRecord.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.cmdSaveToRecord.Properties.ReadOnly = True
        Me.cmdSaveToRecord.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'lblRecSeries
        '
        Me.lblRecSeries.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRecSeries.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblRecSeries, "lblRecSeries")
        Me.lblRecSeries.Name = "lblRecSeries"
        '
        'Label6
        '
        Me.Label6.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'txtSeriesDesc
        '
        resources.ApplyResources(Me.txtSeriesDesc, "txtSeriesDesc")
        Me.txtSeriesDesc.Name = "txtSeriesDesc"
        Me.txtSeriesDesc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.txtSeriesDesc.Properties.Appearance.Options.UseBackColor = True
        Me.txtSeriesDesc.Properties.ReadOnly = True
        Me.txtSeriesDesc.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSeriesDesc.TabStop = False
        '
        'lblSeriesDesc
        '
        Me.lblSeriesDesc.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblSeriesDesc.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblSeriesDesc, "lblSeriesDesc")
        Me.lblSeriesDesc.Name = "lblSeriesDesc"
        '
        'txtRecDesc
        '
        resources.ApplyResources(Me.txtRecDesc, "txtRecDesc")
        Me.txtRecDesc.Name = "txtRecDesc"
        Me.txtRecDesc.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtRecDesc.Properties.Appearance.Options.UseForeColor = True
        Me.txtRecDesc.Properties.MaxLength = 150
        '
        'CmdRecordSeriesSelect
        '
        resources.ApplyResources(Me.CmdRecordSeriesSelect, "CmdRecordSeriesSelect")
        Me.CmdRecordSeriesSelect.Name = "CmdRecordSeriesSelect"
        '
        'ldlRecDesc
        '
        Me.ldlRecDesc.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ldlRecDesc.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.ldlRecDesc, "ldlRecDesc")
        Me.ldlRecDesc.Name = "ldlRecDesc"
        '
        'lblRTNDurationValue
        '
        Me.lblRTNDurationValue.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRTNDurationValue.Appearance.Font = CType(resources.GetObject("lblRTNDurationValue.Appearance.Font"), System.Drawing.Font)
        Me.lblRTNDurationValue.Appearance.Options.UseBackColor = True
        Me.lblRTNDurationValue.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.lblRTNDurationValue, "lblRTNDurationValue")
        Me.lblRTNDurationValue.Name = "lblRTNDurationValue"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        Me.txtName.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtName.Properties.Appearance.Options.UseForeColor = True
        Me.txtName.Properties.MaxLength = 150
        '
        'lblBasedate
        '
        Me.lblBasedate.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblBasedate.Appearance.Options.UseBackColor = True
        Me.lblBasedate.Appearance.Options.UseTextOptions = True
        Me.lblBasedate.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        resources.ApplyResources(Me.lblBasedate, "lblBasedate")
        Me.lblBasedate.Name = "lblBasedate"
        '
        'lblName
        '
        Me.lblName.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblDispDate
        '
        Me.lblDispDate.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDispDate.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblDispDate, "lblDispDate")
        Me.lblDispDate.Name = "lblDispDate"
        '
        'lkpRecordSeries
        '
        resources.ApplyResources(Me.lkpRecordSeries, "lkpRecordSeries")
        Me.lkpRecordSeries.Name = "lkpRecordSeries"
        Me.lkpRecordSeries.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("lkpRecordSeries.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.lkpRecordSeries.Properties.NullText = resources.GetString("lkpRecordSeries.Properties.NullText")
        '
        'lblRTNDuration
        '
        Me.lblRTNDuration.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblRTNDuration.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblRTNDuration, "lblRTNDuration")
        Me.lblRTNDuration.Name = "lblRTNDuration"
        '
        'dtEditBasedate
        '
        resources.ApplyResources(Me.dtEditBasedate, "dtEditBasedate")
        Me.dtEditBasedate.Name = "dtEditBasedate"
        Me.dtEditBasedate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtEditBasedate.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtEditBasedate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'txtDispdate
        '
        resources.ApplyResources(Me.txtDispdate, "txtDispdate")
        Me.txtDispdate.Name = "txtDispdate"
        Me.txtDispdate.Properties.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.txtDispdate.Properties.Appearance.Options.UseBackColor = True
        Me.txtDispdate.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.txtDispdate.Properties.ReadOnly = True
        '
        'pnlHold
        '
        Me.pnlHold.Controls.Add(Me.LkpHoldtype)
        Me.pnlHold.Controls.Add(Me.txtHoldReason)
        Me.pnlHold.Controls.Add(Me.lblHoldReason)
        Me.pnlHold.Controls.Add(Me.lblHoldType)
        resources.ApplyResources(Me.pnlHold, "pnlHold")
        Me.pnlHold.Name = "pnlHold"
        '
        'LkpHoldtype
        '
        resources.ApplyResources(Me.LkpHoldtype, "LkpHoldtype")
        Me.LkpHoldtype.Name = "LkpHoldtype"
        Me.LkpHoldtype.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LkpHoldtype.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.LkpHoldtype.Properties.NullText = resources.GetString("LkpHoldtype.Properties.NullText")
        '
        'txtHoldReason
        '
        resources.ApplyResources(Me.txtHoldReason, "txtHoldReason")
        Me.txtHoldReason.Name = "txtHoldReason"
        Me.txtHoldReason.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.txtHoldReason.Properties.Appearance.Options.UseBackColor = True
        Me.txtHoldReason.Properties.ReadOnly = True
        Me.txtHoldReason.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'lblHoldReason
        '
        Me.lblHoldReason.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblHoldReason.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblHoldReason, "lblHoldReason")
        Me.lblHoldReason.Name = "lblHoldReason"
        '
        'lblHoldType
        '
        Me.lblHoldType.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblHoldType.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblHoldType, "lblHoldType")
        Me.lblHoldType.Name = "lblHoldType"
        '
        'grpFields
        '
        Me.grpFields.Controls.Add(Me.CustomFieldsCtrl)
        resources.ApplyResources(Me.grpFields, "grpFields")
        Me.grpFields.Name = "grpFields"
        '
        'CustomFieldsCtrl
        '
        Me.CustomFieldsCtrl.AllowEdit = False
        Me.CustomFieldsCtrl.ConString = Nothing
        Me.CustomFieldsCtrl.customfieldId = Nothing
        Me.CustomFieldsCtrl.CustomFieldsLostfocus = False
        Me.CustomFieldsCtrl.DisplayOnly = False
        resources.ApplyResources(Me.CustomFieldsCtrl, "CustomFieldsCtrl")
        Me.CustomFieldsCtrl.Name = "CustomFieldsCtrl"
        Me.CustomFieldsCtrl.strUserID = Nothing
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmRTNNewRecord
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.grpNewRecord)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNNewRecord"
        Me.ShowInTaskbar = False
        CType(Me.grpNewRecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewRecord.ResumeLayout(False)
        CType(Me.pnlButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.pnlRadioButton, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRadioButton.ResumeLayout(False)
        CType(Me.rbnApplySubFileFolders.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        CType(Me.pnlNewRecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNewRecord.ResumeLayout(False)
        Me.pnlNewRecord.PerformLayout()
        CType(Me.txtVolume.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRecordID.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSaveToRecord.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSeriesDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRecDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lkpRecordSeries.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEditBasedate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEditBasedate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDispdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlHold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHold.ResumeLayout(False)
        Me.pnlHold.PerformLayout()
        CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHoldReason.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
