<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNHoldRecord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNHoldRecord))
        Me.cmdCancelHoldRecord = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRecName = New DevExpress.XtraEditors.LabelControl()
        Me.pnlHoldType = New DevExpress.XtraEditors.PanelControl()
        Me.lblRecNameValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblRecNoValue = New DevExpress.XtraEditors.LabelControl()
        Me.lblrecNo = New DevExpress.XtraEditors.LabelControl()
        Me.LkpHoldtype = New DevExpress.XtraEditors.LookUpEdit()
        Me.txtHoldReason = New DevExpress.XtraEditors.MemoEdit()
        Me.lblHoldReason = New DevExpress.XtraEditors.LabelControl()
        Me.lblHoldType = New DevExpress.XtraEditors.LabelControl()
        Me.cmdSaveHoldRecord = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHoldType.SuspendLayout()
        CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHoldReason.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancelHoldRecord
        '
        Me.cmdCancelHoldRecord.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancelHoldRecord, "cmdCancelHoldRecord")
        Me.cmdCancelHoldRecord.Name = "cmdCancelHoldRecord"
        '
        'lblRecName
        '
        resources.ApplyResources(Me.lblRecName, "lblRecName")
        Me.lblRecName.Name = "lblRecName"
        '
        'pnlHoldType
        '
        Me.pnlHoldType.Controls.Add(Me.lblRecNameValue)
        Me.pnlHoldType.Controls.Add(Me.lblRecNoValue)
        Me.pnlHoldType.Controls.Add(Me.lblrecNo)
        Me.pnlHoldType.Controls.Add(Me.LkpHoldtype)
        Me.pnlHoldType.Controls.Add(Me.txtHoldReason)
        Me.pnlHoldType.Controls.Add(Me.lblHoldReason)
        Me.pnlHoldType.Controls.Add(Me.lblHoldType)
        Me.pnlHoldType.Controls.Add(Me.lblRecName)
        resources.ApplyResources(Me.pnlHoldType, "pnlHoldType")
        Me.pnlHoldType.Name = "pnlHoldType"
        '
        'lblRecNameValue
        '
        resources.ApplyResources(Me.lblRecNameValue, "lblRecNameValue")
        Me.lblRecNameValue.Name = "lblRecNameValue"
        '
        'lblRecNoValue
        '
        resources.ApplyResources(Me.lblRecNoValue, "lblRecNoValue")
        Me.lblRecNoValue.Name = "lblRecNoValue"
        '
        'lblrecNo
        '
        resources.ApplyResources(Me.lblrecNo, "lblrecNo")
        Me.lblrecNo.Name = "lblrecNo"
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
        'cmdSaveHoldRecord
        '
        resources.ApplyResources(Me.cmdSaveHoldRecord, "cmdSaveHoldRecord")
        Me.cmdSaveHoldRecord.Name = "cmdSaveHoldRecord"
        '
        'frmRTNHoldRecord
        '
        Me.AcceptButton = Me.cmdSaveHoldRecord
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancelHoldRecord
        Me.Controls.Add(Me.cmdCancelHoldRecord)
        Me.Controls.Add(Me.cmdSaveHoldRecord)
        Me.Controls.Add(Me.pnlHoldType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNHoldRecord"
        Me.ShowInTaskbar = False
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHoldType.ResumeLayout(False)
        Me.pnlHoldType.PerformLayout()
        CType(Me.LkpHoldtype.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHoldReason.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancelHoldRecord As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblRecName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlHoldType As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdSaveHoldRecord As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblRecNameValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblRecNoValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblrecNo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LkpHoldtype As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents txtHoldReason As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents lblHoldReason As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHoldType As DevExpress.XtraEditors.LabelControl

End Class
