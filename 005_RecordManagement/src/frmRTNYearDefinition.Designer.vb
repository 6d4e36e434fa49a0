<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNYearDefinition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNYearDefinition))
        Me.dtStartdate = New DevExpress.XtraEditors.DateEdit()
        Me.cmdCancelYearDef = New DevExpress.XtraEditors.SimpleButton()
        Me.lblYearName = New DevExpress.XtraEditors.LabelControl()
        Me.lblStartDate = New DevExpress.XtraEditors.LabelControl()
        Me.txtYearLable = New DevExpress.XtraEditors.TextEdit()
        Me.pnlYearDefinition = New DevExpress.XtraEditors.PanelControl()
        Me.dtEnddate = New DevExpress.XtraEditors.DateEdit()
        Me.lblEndDate = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSaveYearDef = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.dtStartdate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtStartdate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYearLable.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlYearDefinition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlYearDefinition.SuspendLayout()
        CType(Me.dtEnddate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtEnddate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtStartdate
        '
        resources.ApplyResources(Me.dtStartdate, "dtStartdate")
        Me.dtStartdate.Name = "dtStartdate"
        Me.dtStartdate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtStartdate.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtStartdate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtStartdate.Properties.DisplayFormat.FormatString = "MMMM dd"
        Me.dtStartdate.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtStartdate.Properties.EditFormat.FormatString = "MMMM dd"
        Me.dtStartdate.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        '
        'cmdCancelYearDef
        '
        Me.cmdCancelYearDef.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancelYearDef, "cmdCancelYearDef")
        Me.cmdCancelYearDef.Name = "cmdCancelYearDef"
        '
        'lblYearName
        '
        resources.ApplyResources(Me.lblYearName, "lblYearName")
        Me.lblYearName.Name = "lblYearName"
        '
        'lblStartDate
        '
        resources.ApplyResources(Me.lblStartDate, "lblStartDate")
        Me.lblStartDate.Name = "lblStartDate"
        '
        'txtYearLable
        '
        resources.ApplyResources(Me.txtYearLable, "txtYearLable")
        Me.txtYearLable.Name = "txtYearLable"
        '
        'pnlYearDefinition
        '
        Me.pnlYearDefinition.Controls.Add(Me.dtEnddate)
        Me.pnlYearDefinition.Controls.Add(Me.lblEndDate)
        Me.pnlYearDefinition.Controls.Add(Me.txtYearLable)
        Me.pnlYearDefinition.Controls.Add(Me.lblStartDate)
        Me.pnlYearDefinition.Controls.Add(Me.lblYearName)
        Me.pnlYearDefinition.Controls.Add(Me.dtStartdate)
        resources.ApplyResources(Me.pnlYearDefinition, "pnlYearDefinition")
        Me.pnlYearDefinition.Name = "pnlYearDefinition"
        '
        'dtEnddate
        '
        resources.ApplyResources(Me.dtEnddate, "dtEnddate")
        Me.dtEnddate.Name = "dtEnddate"
        Me.dtEnddate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtEnddate.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtEnddate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtEnddate.Properties.DisplayFormat.FormatString = "MMMM dd"
        Me.dtEnddate.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtEnddate.Properties.EditFormat.FormatString = "MMMM dd"
        Me.dtEnddate.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtEnddate.Properties.ReadOnly = True
        '
        'lblEndDate
        '
        resources.ApplyResources(Me.lblEndDate, "lblEndDate")
        Me.lblEndDate.Name = "lblEndDate"
        '
        'cmdSaveYearDef
        '
        resources.ApplyResources(Me.cmdSaveYearDef, "cmdSaveYearDef")
        Me.cmdSaveYearDef.Name = "cmdSaveYearDef"
        '
        'frmRTNYearDefinition
        '
        Me.AcceptButton = Me.cmdSaveYearDef
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancelYearDef
        Me.Controls.Add(Me.cmdSaveYearDef)
        Me.Controls.Add(Me.pnlYearDefinition)
        Me.Controls.Add(Me.cmdCancelYearDef)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNYearDefinition"
        Me.ShowInTaskbar = False
        CType(Me.dtStartdate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtStartdate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYearLable.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlYearDefinition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlYearDefinition.ResumeLayout(False)
        Me.pnlYearDefinition.PerformLayout()
        CType(Me.dtEnddate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtEnddate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtStartdate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents cmdCancelYearDef As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblYearName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblStartDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtYearLable As DevExpress.XtraEditors.TextEdit
    Friend WithEvents pnlYearDefinition As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdSaveYearDef As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblEndDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtEnddate As DevExpress.XtraEditors.DateEdit
End Class
