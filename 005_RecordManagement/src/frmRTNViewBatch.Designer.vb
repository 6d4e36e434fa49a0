Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNViewBatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNViewBatch))
        Me.cmdBatchStatus = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdViewRecords = New DevExpress.XtraEditors.SimpleButton()
        Me.grpBatchDetails = New DevExpress.XtraEditors.GroupControl()
        Me.lblBatchNotesValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchNotes = New DevExpress.XtraEditors.LabelControl()
        Me.gdCustomFields = New DevExpress.XtraGrid.GridControl()
        Me.gvCustomFields = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.lblSeriesnameValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblSeriesNames = New DevExpress.XtraEditors.LabelControl()
        Me.lblBEndDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBatchDisposed = New DevExpress.XtraEditors.PanelControl()
        Me.lblDisposedByValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblDisposedDateVaule = New DevExpress.XtraEditors.LabelControl()
        Me.lblDisposedDate = New DevExpress.XtraEditors.LabelControl()
        Me.lblDisposedBy = New DevExpress.XtraEditors.LabelControl()
        Me.lblBStartDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBatchApproved = New DevExpress.XtraEditors.PanelControl()
        Me.lblApprovedByValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblApprovedDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblApprovedBy = New DevExpress.XtraEditors.LabelControl()
        Me.lblApprovedDate = New DevExpress.XtraEditors.LabelControl()
        Me.lblBEndDate = New DevExpress.XtraEditors.LabelControl()
        Me.lblBStartDate = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBatchCreated = New DevExpress.XtraEditors.PanelControl()
        Me.lblBatchCreatedByValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchCreatedDateValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblCreated = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchCreatedDate = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchTypeValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchType = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchIDValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchNameValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchID = New DevExpress.XtraEditors.LabelControl()
        Me.lblBatchName = New DevExpress.XtraEditors.LabelControl()
        Me.pnlTopBlank = New DevExpress.XtraEditors.PanelControl()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        Me.gdbatch = New DevExpress.XtraGrid.GridControl()
        Me.gvBatch = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdBatchPrint = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdReject = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdReport = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpBatchDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBatchDetails.SuspendLayout()
        CType(Me.gdCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCustomFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBatchDisposed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBatchDisposed.SuspendLayout()
        CType(Me.pnlBatchApproved, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBatchApproved.SuspendLayout()
        CType(Me.pnlBatchCreated, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBatchCreated.SuspendLayout()
        CType(Me.pnlTopBlank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdbatch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdBatchStatus
        '
        resources.ApplyResources(Me.cmdBatchStatus, "cmdBatchStatus")
        Me.cmdBatchStatus.Name = "cmdBatchStatus"
        '
        'cmdViewRecords
        '
        resources.ApplyResources(Me.cmdViewRecords, "cmdViewRecords")
        Me.cmdViewRecords.Name = "cmdViewRecords"
        '
        'grpBatchDetails
        '
        Me.grpBatchDetails.AllowHtmlText = True
        Me.grpBatchDetails.Controls.Add(Me.lblBatchNotesValue)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchNotes)
        Me.grpBatchDetails.Controls.Add(Me.gdCustomFields)
        Me.grpBatchDetails.Controls.Add(Me.lblSeriesnameValue)
        Me.grpBatchDetails.Controls.Add(Me.lblSeriesNames)
        Me.grpBatchDetails.Controls.Add(Me.lblBEndDateValue)
        Me.grpBatchDetails.Controls.Add(Me.pnlBatchDisposed)
        Me.grpBatchDetails.Controls.Add(Me.lblBStartDateValue)
        Me.grpBatchDetails.Controls.Add(Me.pnlBatchApproved)
        Me.grpBatchDetails.Controls.Add(Me.lblBEndDate)
        Me.grpBatchDetails.Controls.Add(Me.lblBStartDate)
        Me.grpBatchDetails.Controls.Add(Me.pnlBatchCreated)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchTypeValue)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchType)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchIDValue)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchNameValue)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchID)
        Me.grpBatchDetails.Controls.Add(Me.lblBatchName)
        resources.ApplyResources(Me.grpBatchDetails, "grpBatchDetails")
        Me.grpBatchDetails.Name = "grpBatchDetails"
        '
        'lblBatchNotesValue
        '
        Me.lblBatchNotesValue.AutoEllipsis = True
        resources.ApplyResources(Me.lblBatchNotesValue, "lblBatchNotesValue")
        Me.lblBatchNotesValue.Name = "lblBatchNotesValue"
        '
        'lblBatchNotes
        '
        Me.lblBatchNotes.AllowHtmlString = True
        resources.ApplyResources(Me.lblBatchNotes, "lblBatchNotes")
        Me.lblBatchNotes.Name = "lblBatchNotes"
        '
        'gdCustomFields
        '
        resources.ApplyResources(Me.gdCustomFields, "gdCustomFields")
        Me.gdCustomFields.MainView = Me.gvCustomFields
        Me.gdCustomFields.Name = "gdCustomFields"
        Me.gdCustomFields.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemLookUpEdit1})
        Me.gdCustomFields.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCustomFields})
        '
        'gvCustomFields
        '
        Me.gvCustomFields.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvCustomFields.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvCustomFields.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCustomFields.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvCustomFields.GridControl = Me.gdCustomFields
        Me.gvCustomFields.Name = "gvCustomFields"
        Me.gvCustomFields.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvCustomFields.OptionsBehavior.Editable = False
        Me.gvCustomFields.OptionsMenu.EnableColumnMenu = False
        Me.gvCustomFields.OptionsMenu.EnableFooterMenu = False
        Me.gvCustomFields.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCustomFields.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gvCustomFields.OptionsView.EnableAppearanceOddRow = True
        Me.gvCustomFields.OptionsView.ShowGroupPanel = False
        Me.gvCustomFields.OptionsView.ShowIndicator = False
        Me.gvCustomFields.OptionsView.ShowPreviewRowLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.gvCustomFields.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.[False]
        '
        'RepositoryItemLookUpEdit1
        '
        resources.ApplyResources(Me.RepositoryItemLookUpEdit1, "RepositoryItemLookUpEdit1")
        Me.RepositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemLookUpEdit1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1"
        '
        'lblSeriesnameValue
        '
        Me.lblSeriesnameValue.AutoEllipsis = True
        resources.ApplyResources(Me.lblSeriesnameValue, "lblSeriesnameValue")
        Me.lblSeriesnameValue.Name = "lblSeriesnameValue"
        '
        'lblSeriesNames
        '
        Me.lblSeriesNames.AllowHtmlString = True
        resources.ApplyResources(Me.lblSeriesNames, "lblSeriesNames")
        Me.lblSeriesNames.Name = "lblSeriesNames"
        '
        'lblBEndDateValue
        '
        resources.ApplyResources(Me.lblBEndDateValue, "lblBEndDateValue")
        Me.lblBEndDateValue.Name = "lblBEndDateValue"
        '
        'pnlBatchDisposed
        '
        Me.pnlBatchDisposed.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBatchDisposed.Controls.Add(Me.lblDisposedByValue)
        Me.pnlBatchDisposed.Controls.Add(Me.lblDisposedDateVaule)
        Me.pnlBatchDisposed.Controls.Add(Me.lblDisposedDate)
        Me.pnlBatchDisposed.Controls.Add(Me.lblDisposedBy)
        resources.ApplyResources(Me.pnlBatchDisposed, "pnlBatchDisposed")
        Me.pnlBatchDisposed.Name = "pnlBatchDisposed"
        '
        'lblDisposedByValue
        '
        resources.ApplyResources(Me.lblDisposedByValue, "lblDisposedByValue")
        Me.lblDisposedByValue.Name = "lblDisposedByValue"
        '
        'lblDisposedDateVaule
        '
        resources.ApplyResources(Me.lblDisposedDateVaule, "lblDisposedDateVaule")
        Me.lblDisposedDateVaule.Name = "lblDisposedDateVaule"
        '
        'lblDisposedDate
        '
        Me.lblDisposedDate.AllowHtmlString = True
        Me.lblDisposedDate.Appearance.Options.UseTextOptions = True
        Me.lblDisposedDate.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        resources.ApplyResources(Me.lblDisposedDate, "lblDisposedDate")
        Me.lblDisposedDate.Name = "lblDisposedDate"
        '
        'lblDisposedBy
        '
        Me.lblDisposedBy.AllowHtmlString = True
        resources.ApplyResources(Me.lblDisposedBy, "lblDisposedBy")
        Me.lblDisposedBy.Name = "lblDisposedBy"
        '
        'lblBStartDateValue
        '
        resources.ApplyResources(Me.lblBStartDateValue, "lblBStartDateValue")
        Me.lblBStartDateValue.Name = "lblBStartDateValue"
        '
        'pnlBatchApproved
        '
        Me.pnlBatchApproved.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBatchApproved.Controls.Add(Me.lblApprovedByValue)
        Me.pnlBatchApproved.Controls.Add(Me.lblApprovedDateValue)
        Me.pnlBatchApproved.Controls.Add(Me.lblApprovedBy)
        Me.pnlBatchApproved.Controls.Add(Me.lblApprovedDate)
        resources.ApplyResources(Me.pnlBatchApproved, "pnlBatchApproved")
        Me.pnlBatchApproved.Name = "pnlBatchApproved"
        '
        'lblApprovedByValue
        '
        resources.ApplyResources(Me.lblApprovedByValue, "lblApprovedByValue")
        Me.lblApprovedByValue.Name = "lblApprovedByValue"
        '
        'lblApprovedDateValue
        '
        resources.ApplyResources(Me.lblApprovedDateValue, "lblApprovedDateValue")
        Me.lblApprovedDateValue.Name = "lblApprovedDateValue"
        '
        'lblApprovedBy
        '
        Me.lblApprovedBy.AllowHtmlString = True
        resources.ApplyResources(Me.lblApprovedBy, "lblApprovedBy")
        Me.lblApprovedBy.Name = "lblApprovedBy"
        '
        'lblApprovedDate
        '
        Me.lblApprovedDate.AllowHtmlString = True
        Me.lblApprovedDate.Appearance.Options.UseTextOptions = True
        Me.lblApprovedDate.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        resources.ApplyResources(Me.lblApprovedDate, "lblApprovedDate")
        Me.lblApprovedDate.Name = "lblApprovedDate"
        '
        'lblBEndDate
        '
        Me.lblBEndDate.AllowHtmlString = True
        resources.ApplyResources(Me.lblBEndDate, "lblBEndDate")
        Me.lblBEndDate.Name = "lblBEndDate"
        '
        'lblBStartDate
        '
        Me.lblBStartDate.AllowHtmlString = True
        resources.ApplyResources(Me.lblBStartDate, "lblBStartDate")
        Me.lblBStartDate.Name = "lblBStartDate"
        '
        'pnlBatchCreated
        '
        Me.pnlBatchCreated.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBatchCreated.Controls.Add(Me.lblBatchCreatedByValue)
        Me.pnlBatchCreated.Controls.Add(Me.lblBatchCreatedDateValue)
        Me.pnlBatchCreated.Controls.Add(Me.lblCreated)
        Me.pnlBatchCreated.Controls.Add(Me.lblBatchCreatedDate)
        resources.ApplyResources(Me.pnlBatchCreated, "pnlBatchCreated")
        Me.pnlBatchCreated.Name = "pnlBatchCreated"
        '
        'lblBatchCreatedByValue
        '
        resources.ApplyResources(Me.lblBatchCreatedByValue, "lblBatchCreatedByValue")
        Me.lblBatchCreatedByValue.Name = "lblBatchCreatedByValue"
        '
        'lblBatchCreatedDateValue
        '
        resources.ApplyResources(Me.lblBatchCreatedDateValue, "lblBatchCreatedDateValue")
        Me.lblBatchCreatedDateValue.Name = "lblBatchCreatedDateValue"
        '
        'lblCreated
        '
        Me.lblCreated.AllowHtmlString = True
        resources.ApplyResources(Me.lblCreated, "lblCreated")
        Me.lblCreated.Name = "lblCreated"
        '
        'lblBatchCreatedDate
        '
        Me.lblBatchCreatedDate.AllowHtmlString = True
        Me.lblBatchCreatedDate.Appearance.Options.UseTextOptions = True
        Me.lblBatchCreatedDate.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        resources.ApplyResources(Me.lblBatchCreatedDate, "lblBatchCreatedDate")
        Me.lblBatchCreatedDate.Name = "lblBatchCreatedDate"
        '
        'lblBatchTypeValue
        '
        resources.ApplyResources(Me.lblBatchTypeValue, "lblBatchTypeValue")
        Me.lblBatchTypeValue.Name = "lblBatchTypeValue"
        '
        'lblBatchType
        '
        Me.lblBatchType.AllowHtmlString = True
        resources.ApplyResources(Me.lblBatchType, "lblBatchType")
        Me.lblBatchType.Name = "lblBatchType"
        '
        'lblBatchIDValue
        '
        resources.ApplyResources(Me.lblBatchIDValue, "lblBatchIDValue")
        Me.lblBatchIDValue.Name = "lblBatchIDValue"
        '
        'lblBatchNameValue
        '
        resources.ApplyResources(Me.lblBatchNameValue, "lblBatchNameValue")
        Me.lblBatchNameValue.Name = "lblBatchNameValue"
        '
        'lblBatchID
        '
        Me.lblBatchID.AllowHtmlString = True
        resources.ApplyResources(Me.lblBatchID, "lblBatchID")
        Me.lblBatchID.Name = "lblBatchID"
        '
        'lblBatchName
        '
        Me.lblBatchName.AllowHtmlString = True
        resources.ApplyResources(Me.lblBatchName, "lblBatchName")
        Me.lblBatchName.Name = "lblBatchName"
        '
        'pnlTopBlank
        '
        Me.pnlTopBlank.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.pnlTopBlank, "pnlTopBlank")
        Me.pnlTopBlank.Name = "pnlTopBlank"
        '
        'cmdClose
        '
        resources.ApplyResources(Me.cmdClose, "cmdClose")
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Name = "cmdClose"
        '
        'gdbatch
        '
        resources.ApplyResources(Me.gdbatch, "gdbatch")
        Me.gdbatch.EmbeddedNavigator.Margin = CType(resources.GetObject("gdbatch.EmbeddedNavigator.Margin"), System.Windows.Forms.Padding)
        Me.gdbatch.MainView = Me.gvBatch
        Me.gdbatch.Name = "gdbatch"
        Me.gdbatch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvBatch})
        '
        'gvBatch
        '
        Me.gvBatch.Appearance.GroupRow.BackColor = System.Drawing.Color.Silver
        Me.gvBatch.Appearance.GroupRow.ForeColor = System.Drawing.Color.Black
        Me.gvBatch.Appearance.GroupRow.Options.UseBackColor = True
        Me.gvBatch.Appearance.GroupRow.Options.UseForeColor = True
        Me.gvBatch.Appearance.HeaderPanel.Font = CType(resources.GetObject("gvBatch.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.gvBatch.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvBatch.Appearance.Row.Options.UseTextOptions = True
        Me.gvBatch.Appearance.Row.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.gvBatch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvBatch.GridControl = Me.gdbatch
        Me.gvBatch.Name = "gvBatch"
        Me.gvBatch.OptionsBehavior.AllowIncrementalSearch = True
        Me.gvBatch.OptionsBehavior.Editable = False
        Me.gvBatch.OptionsCustomization.AllowFilter = False
        Me.gvBatch.OptionsMenu.EnableColumnMenu = False
        Me.gvBatch.OptionsMenu.EnableFooterMenu = False
        Me.gvBatch.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvBatch.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvBatch.OptionsSelection.MultiSelect = True
        Me.gvBatch.OptionsView.ColumnAutoWidth = False
        Me.gvBatch.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.gvBatch.OptionsView.ShowIndicator = False
        '
        'cmdBatchPrint
        '
        resources.ApplyResources(Me.cmdBatchPrint, "cmdBatchPrint")
        Me.cmdBatchPrint.Name = "cmdBatchPrint"
        '
        'cmdReject
        '
        resources.ApplyResources(Me.cmdReject, "cmdReject")
        Me.cmdReject.Name = "cmdReject"
        '
        'cmdReport
        '
        resources.ApplyResources(Me.cmdReport, "cmdReport")
        Me.cmdReport.Name = "cmdReport"
        '
        'frmRTNViewBatch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdClose
        Me.Controls.Add(Me.cmdReport)
        Me.Controls.Add(Me.cmdReject)
        Me.Controls.Add(Me.cmdBatchPrint)
        Me.Controls.Add(Me.gdbatch)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.pnlTopBlank)
        Me.Controls.Add(Me.grpBatchDetails)
        Me.Controls.Add(Me.cmdBatchStatus)
        Me.Controls.Add(Me.cmdViewRecords)
        Me.MinimizeBox = False
        Me.Name = "frmRTNViewBatch"
        CType(Me.grpBatchDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBatchDetails.ResumeLayout(False)
        Me.grpBatchDetails.PerformLayout()
        CType(Me.gdCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCustomFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBatchDisposed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBatchDisposed.ResumeLayout(False)
        Me.pnlBatchDisposed.PerformLayout()
        CType(Me.pnlBatchApproved, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBatchApproved.ResumeLayout(False)
        Me.pnlBatchApproved.PerformLayout()
        CType(Me.pnlBatchCreated, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBatchCreated.ResumeLayout(False)
        Me.pnlBatchCreated.PerformLayout()
        CType(Me.pnlTopBlank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdbatch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdBatchStatus As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdViewRecords As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpBatchDetails As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblBatchCreatedByValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchCreatedDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCreated As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchIDValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchNameValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchID As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchCreatedDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBStartDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBEndDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBStartDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBEndDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblApprovedByValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblApprovedDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblApprovedBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblApprovedDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdbatch As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvBatch As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmdBatchPrint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdReject As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblBatchTypeValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBatchDisposed As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblDisposedByValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDisposedDateVaule As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDisposedBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDisposedDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBatchApproved As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlBatchCreated As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblSeriesnameValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSeriesNames As DevExpress.XtraEditors.LabelControl
    Public WithEvents gdCustomFields As DevExpress.XtraGrid.GridControl
    Public WithEvents gvCustomFields As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RepositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents cmdReport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlTopBlank As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblBatchNotesValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBatchNotes As DevExpress.XtraEditors.LabelControl

End Class
