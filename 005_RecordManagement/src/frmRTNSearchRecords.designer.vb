<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRTNSearchRecords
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
   <Global.System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNSearchRecords))
      Me.grpSearchrecords = New DevExpress.XtraEditors.GroupControl()
      Me.pnlSearchTop = New DevExpress.XtraEditors.PanelControl()
      Me.txtRecSeries = New DevExpress.XtraEditors.TextEdit()
      Me.cmdRecSerSelect = New DevExpress.XtraEditors.SimpleButton()
      Me.cmbsearchfor = New DevExpress.XtraEditors.ComboBoxEdit()
      Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
      Me.lblDispDateThrough = New DevExpress.XtraEditors.LabelControl()
      Me.LkpHoldtype = New DevExpress.XtraEditors.LookUpEdit()
      Me.lblHoldtype = New DevExpress.XtraEditors.LabelControl()
      Me.lblDispDateFrom = New DevExpress.XtraEditors.LabelControl()
      Me.dtDispoDatethrough = New DevExpress.XtraEditors.DateEdit()
      Me.dtDispoDateFrom = New DevExpress.XtraEditors.DateEdit()
      Me.lblRecSeries = New DevExpress.XtraEditors.LabelControl()
      Me.txtNameId = New DevExpress.XtraEditors.TextEdit()
      Me.lblName = New DevExpress.XtraEditors.LabelControl()
      Me.grpCustomFields = New DevExpress.XtraEditors.GroupControl()
      Me.pnlCustomFieldsSearch = New DevExpress.XtraEditors.PanelControl()
      Me.btnAddCFCond = New DevExpress.XtraEditors.SimpleButton()
      Me.gdCustomFieldsSearch = New DevExpress.XtraGrid.GridControl()
      Me.gvCustomFieldsSearch = New DevExpress.XtraGrid.Views.Grid.GridView()
      Me.chkCFSearch = New DevExpress.XtraEditors.CheckEdit()
      Me.rdgCustomFields = New DevExpress.XtraEditors.RadioGroup()
      Me.lblNote = New DevExpress.XtraEditors.LabelControl()
      Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
      Me.cmdSearch = New DevExpress.XtraEditors.SimpleButton()
      CType(Me.grpSearchrecords, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpSearchrecords.SuspendLayout()
      CType(Me.pnlSearchTop, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.pnlSearchTop.SuspendLayout()
      CType(Me.txtRecSeries.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.cmbsearchfor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dtDispoDatethrough.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dtDispoDatethrough.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dtDispoDateFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dtDispoDateFrom.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtNameId.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpCustomFields.SuspendLayout()
      CType(Me.pnlCustomFieldsSearch, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.pnlCustomFieldsSearch.SuspendLayout()
      CType(Me.gdCustomFieldsSearch, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.gvCustomFieldsSearch, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.chkCFSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.rdgCustomFields.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'grpSearchrecords
      '
      Me.grpSearchrecords.AppearanceCaption.Font = CType(resources.GetObject("grpSearchrecords.AppearanceCaption.Font"), System.Drawing.Font)
      Me.grpSearchrecords.AppearanceCaption.Options.UseFont = True
      Me.grpSearchrecords.Controls.Add(Me.pnlSearchTop)
      Me.grpSearchrecords.Controls.Add(Me.grpCustomFields)
      resources.ApplyResources(Me.grpSearchrecords, "grpSearchrecords")
      Me.grpSearchrecords.Name = "grpSearchrecords"
      Me.grpSearchrecords.ShowCaption = False
      '
      'pnlSearchTop
      '
      Me.pnlSearchTop.Controls.Add(Me.txtRecSeries)
      Me.pnlSearchTop.Controls.Add(Me.cmdRecSerSelect)
      Me.pnlSearchTop.Controls.Add(Me.cmbsearchfor)
      Me.pnlSearchTop.Controls.Add(Me.LabelControl3)
      Me.pnlSearchTop.Controls.Add(Me.lblDispDateThrough)
      Me.pnlSearchTop.Controls.Add(Me.LkpHoldtype)
      Me.pnlSearchTop.Controls.Add(Me.lblHoldtype)
      Me.pnlSearchTop.Controls.Add(Me.lblDispDateFrom)
      Me.pnlSearchTop.Controls.Add(Me.dtDispoDatethrough)
      Me.pnlSearchTop.Controls.Add(Me.dtDispoDateFrom)
      Me.pnlSearchTop.Controls.Add(Me.lblRecSeries)
      Me.pnlSearchTop.Controls.Add(Me.txtNameId)
      Me.pnlSearchTop.Controls.Add(Me.lblName)
      resources.ApplyResources(Me.pnlSearchTop, "pnlSearchTop")
      Me.pnlSearchTop.Name = "pnlSearchTop"
      '
      'txtRecSeries
      '
      resources.ApplyResources(Me.txtRecSeries, "txtRecSeries")
      Me.txtRecSeries.Name = "txtRecSeries"
      Me.txtRecSeries.Properties.ReadOnly = True
      Me.txtRecSeries.TabStop = False
      Me.txtRecSeries.Tag = "ALL"
      '
      'cmdRecSerSelect
      '
      resources.ApplyResources(Me.cmdRecSerSelect, "cmdRecSerSelect")
      Me.cmdRecSerSelect.Name = "cmdRecSerSelect"
      '
      'cmbsearchfor
      '
      resources.ApplyResources(Me.cmbsearchfor, "cmbsearchfor")
      Me.cmbsearchfor.Name = "cmbsearchfor"
      Me.cmbsearchfor.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cmbsearchfor.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
      Me.cmbsearchfor.Properties.Items.AddRange(New Object() {resources.GetString("cmbsearchfor.Properties.Items"), resources.GetString("cmbsearchfor.Properties.Items1"), resources.GetString("cmbsearchfor.Properties.Items2")})
      Me.cmbsearchfor.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
      '
      'LabelControl3
      '
      Me.LabelControl3.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.LabelControl3.Appearance.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.LabelControl3.Appearance.Options.UseBackColor = True
      Me.LabelControl3.Appearance.Options.UseImageAlign = True
      resources.ApplyResources(Me.LabelControl3, "LabelControl3")
      Me.LabelControl3.Name = "LabelControl3"
      '
      'lblDispDateThrough
      '
      Me.lblDispDateThrough.AllowHtmlString = True
      Me.lblDispDateThrough.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.lblDispDateThrough.Appearance.Options.UseBackColor = True
      resources.ApplyResources(Me.lblDispDateThrough, "lblDispDateThrough")
      Me.lblDispDateThrough.Name = "lblDispDateThrough"
      '
      'LkpHoldtype
      '
      resources.ApplyResources(Me.LkpHoldtype, "LkpHoldtype")
      Me.LkpHoldtype.Name = "LkpHoldtype"
      Me.LkpHoldtype.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LkpHoldtype.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
      Me.LkpHoldtype.Properties.NullText = resources.GetString("LkpHoldtype.Properties.NullText")
      '
      'lblHoldtype
      '
      Me.lblHoldtype.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.lblHoldtype.Appearance.Options.UseBackColor = True
      resources.ApplyResources(Me.lblHoldtype, "lblHoldtype")
      Me.lblHoldtype.Name = "lblHoldtype"
      '
      'lblDispDateFrom
      '
      Me.lblDispDateFrom.AllowHtmlString = True
      Me.lblDispDateFrom.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.lblDispDateFrom.Appearance.Options.UseBackColor = True
      resources.ApplyResources(Me.lblDispDateFrom, "lblDispDateFrom")
      Me.lblDispDateFrom.Name = "lblDispDateFrom"
      '
      'dtDispoDatethrough
      '
      resources.ApplyResources(Me.dtDispoDatethrough, "dtDispoDatethrough")
      Me.dtDispoDatethrough.Name = "dtDispoDatethrough"
      Me.dtDispoDatethrough.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtDispoDatethrough.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
      Me.dtDispoDatethrough.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
      '
      'dtDispoDateFrom
      '
      resources.ApplyResources(Me.dtDispoDateFrom, "dtDispoDateFrom")
      Me.dtDispoDateFrom.Name = "dtDispoDateFrom"
      Me.dtDispoDateFrom.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtDispoDateFrom.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
      Me.dtDispoDateFrom.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
      '
      'lblRecSeries
      '
      Me.lblRecSeries.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.lblRecSeries.Appearance.Options.UseBackColor = True
      resources.ApplyResources(Me.lblRecSeries, "lblRecSeries")
      Me.lblRecSeries.Name = "lblRecSeries"
      '
      'txtNameId
      '
      resources.ApplyResources(Me.txtNameId, "txtNameId")
      Me.txtNameId.Name = "txtNameId"
      Me.txtNameId.Properties.Appearance.ForeColor = System.Drawing.Color.Black
      Me.txtNameId.Properties.Appearance.Options.UseForeColor = True
      Me.txtNameId.Properties.MaxLength = 150
      '
      'lblName
      '
      Me.lblName.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.lblName.Appearance.Options.UseBackColor = True
      resources.ApplyResources(Me.lblName, "lblName")
      Me.lblName.Name = "lblName"
      '
      'grpCustomFields
      '
      Me.grpCustomFields.AllowHtmlText = True
      Me.grpCustomFields.Controls.Add(Me.pnlCustomFieldsSearch)
      Me.grpCustomFields.Controls.Add(Me.chkCFSearch)
      Me.grpCustomFields.Controls.Add(Me.rdgCustomFields)
      Me.grpCustomFields.Controls.Add(Me.lblNote)
      resources.ApplyResources(Me.grpCustomFields, "grpCustomFields")
      Me.grpCustomFields.Name = "grpCustomFields"
      '
      'pnlCustomFieldsSearch
      '
      Me.pnlCustomFieldsSearch.Controls.Add(Me.btnAddCFCond)
      Me.pnlCustomFieldsSearch.Controls.Add(Me.gdCustomFieldsSearch)
      resources.ApplyResources(Me.pnlCustomFieldsSearch, "pnlCustomFieldsSearch")
      Me.pnlCustomFieldsSearch.Name = "pnlCustomFieldsSearch"
      '
      'btnAddCFCond
      '
      resources.ApplyResources(Me.btnAddCFCond, "btnAddCFCond")
      Me.btnAddCFCond.Name = "btnAddCFCond"
      '
      'gdCustomFieldsSearch
      '
      resources.ApplyResources(Me.gdCustomFieldsSearch, "gdCustomFieldsSearch")
      Me.gdCustomFieldsSearch.MainView = Me.gvCustomFieldsSearch
      Me.gdCustomFieldsSearch.Name = "gdCustomFieldsSearch"
      Me.gdCustomFieldsSearch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCustomFieldsSearch})
      '
      'gvCustomFieldsSearch
      '
      Me.gvCustomFieldsSearch.GridControl = Me.gdCustomFieldsSearch
      Me.gvCustomFieldsSearch.Name = "gvCustomFieldsSearch"
      Me.gvCustomFieldsSearch.OptionsBehavior.AllowIncrementalSearch = True
      Me.gvCustomFieldsSearch.OptionsView.ShowGroupPanel = False
      Me.gvCustomFieldsSearch.OptionsView.ShowIndicator = False
      '
      'chkCFSearch
      '
      resources.ApplyResources(Me.chkCFSearch, "chkCFSearch")
      Me.chkCFSearch.Name = "chkCFSearch"
      Me.chkCFSearch.Properties.Caption = resources.GetString("chkCFSearch.Properties.Caption")
      Me.chkCFSearch.TabStop = False
      '
      'rdgCustomFields
      '
      resources.ApplyResources(Me.rdgCustomFields, "rdgCustomFields")
      Me.rdgCustomFields.Name = "rdgCustomFields"
      Me.rdgCustomFields.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
      Me.rdgCustomFields.Properties.Appearance.Options.UseBackColor = True
      Me.rdgCustomFields.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgCustomFields.Properties.Items"), resources.GetString("rdgCustomFields.Properties.Items1")), New DevExpress.XtraEditors.Controls.RadioGroupItem(resources.GetObject("rdgCustomFields.Properties.Items2"), resources.GetString("rdgCustomFields.Properties.Items3"))})
      '
      'lblNote
      '
      Me.lblNote.AllowHtmlString = True
      Me.lblNote.Appearance.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.lblNote.Appearance.Options.UseImageAlign = True
      Me.lblNote.Appearance.Options.UseTextOptions = True
      Me.lblNote.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
      resources.ApplyResources(Me.lblNote, "lblNote")
      Me.lblNote.Name = "lblNote"
      '
      'cmdClose
      '
      resources.ApplyResources(Me.cmdClose, "cmdClose")
      Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdClose.Name = "cmdClose"
      '
      'cmdSearch
      '
      resources.ApplyResources(Me.cmdSearch, "cmdSearch")
      Me.cmdSearch.Name = "cmdSearch"
      '
      'frmRTNSearchRecords
      '
      Me.AcceptButton = Me.cmdSearch
      resources.ApplyResources(Me, "$this")
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.CancelButton = Me.cmdClose
      Me.Controls.Add(Me.cmdClose)
      Me.Controls.Add(Me.cmdSearch)
      Me.Controls.Add(Me.grpSearchrecords)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmRTNSearchRecords"
      Me.ShowInTaskbar = False
      CType(Me.grpSearchrecords, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpSearchrecords.ResumeLayout(False)
      CType(Me.pnlSearchTop, System.ComponentModel.ISupportInitialize).EndInit()
      Me.pnlSearchTop.ResumeLayout(False)
      Me.pnlSearchTop.PerformLayout()
      CType(Me.txtRecSeries.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.cmbsearchfor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dtDispoDatethrough.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dtDispoDatethrough.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dtDispoDateFrom.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dtDispoDateFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtNameId.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpCustomFields.ResumeLayout(False)
      CType(Me.pnlCustomFieldsSearch, System.ComponentModel.ISupportInitialize).EndInit()
      Me.pnlCustomFieldsSearch.ResumeLayout(False)
      CType(Me.gdCustomFieldsSearch, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.gvCustomFieldsSearch, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.chkCFSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.rdgCustomFields.Properties, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents grpSearchrecords As DevExpress.XtraEditors.GroupControl
   Friend WithEvents grpCustomFields As DevExpress.XtraEditors.GroupControl
   Friend WithEvents pnlCustomFieldsSearch As DevExpress.XtraEditors.PanelControl
   Friend WithEvents btnAddCFCond As DevExpress.XtraEditors.SimpleButton
   Friend WithEvents gdCustomFieldsSearch As DevExpress.XtraGrid.GridControl
   Friend WithEvents gvCustomFieldsSearch As DevExpress.XtraGrid.Views.Grid.GridView
   Friend WithEvents chkCFSearch As DevExpress.XtraEditors.CheckEdit
   Friend WithEvents rdgCustomFields As DevExpress.XtraEditors.RadioGroup
   Friend WithEvents lblNote As DevExpress.XtraEditors.LabelControl
   Friend WithEvents lblDispDateThrough As DevExpress.XtraEditors.LabelControl
   Friend WithEvents LkpHoldtype As DevExpress.XtraEditors.LookUpEdit
   Friend WithEvents lblHoldtype As DevExpress.XtraEditors.LabelControl
   Friend WithEvents lblDispDateFrom As DevExpress.XtraEditors.LabelControl
   Friend WithEvents dtDispoDatethrough As DevExpress.XtraEditors.DateEdit
   Friend WithEvents dtDispoDateFrom As DevExpress.XtraEditors.DateEdit
   Friend WithEvents lblRecSeries As DevExpress.XtraEditors.LabelControl
   Friend WithEvents txtNameId As DevExpress.XtraEditors.TextEdit
   Friend WithEvents lblName As DevExpress.XtraEditors.LabelControl
   Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
   Friend WithEvents cmdSearch As DevExpress.XtraEditors.SimpleButton
   Friend WithEvents cmbsearchfor As DevExpress.XtraEditors.ComboBoxEdit
   Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
   Friend WithEvents pnlSearchTop As DevExpress.XtraEditors.PanelControl
   Friend WithEvents txtRecSeries As DevExpress.XtraEditors.TextEdit
   Friend WithEvents cmdRecSerSelect As DevExpress.XtraEditors.SimpleButton
End Class
