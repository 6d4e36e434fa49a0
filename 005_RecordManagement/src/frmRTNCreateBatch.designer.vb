<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRTNCreateBatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNCreateBatch))
        Me.lblDesc = New DevExpress.XtraEditors.LabelControl()
        Me.lblName = New DevExpress.XtraEditors.LabelControl()
        Me.txtBatchName = New DevExpress.XtraEditors.TextEdit()
        Me.grpCreateBatch = New DevExpress.XtraEditors.GroupControl()
        Me.txtBatchDesc = New DevExpress.XtraEditors.MemoEdit()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtBatchName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCreateBatch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCreateBatch.SuspendLayout()
        CType(Me.txtBatchDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDesc
        '
        resources.ApplyResources(Me.lblDesc, "lblDesc")
        Me.lblDesc.Name = "lblDesc"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'txtBatchName
        '
        resources.ApplyResources(Me.txtBatchName, "txtBatchName")
        Me.txtBatchName.Name = "txtBatchName"
        Me.txtBatchName.Properties.MaxLength = 150
        '
        'grpCreateBatch
        '
        Me.grpCreateBatch.Controls.Add(Me.txtBatchDesc)
        Me.grpCreateBatch.Controls.Add(Me.lblDesc)
        Me.grpCreateBatch.Controls.Add(Me.lblName)
        Me.grpCreateBatch.Controls.Add(Me.txtBatchName)
        resources.ApplyResources(Me.grpCreateBatch, "grpCreateBatch")
        Me.grpCreateBatch.Name = "grpCreateBatch"
        Me.grpCreateBatch.ShowCaption = False
        '
        'txtBatchDesc
        '
        resources.ApplyResources(Me.txtBatchDesc, "txtBatchDesc")
        Me.txtBatchDesc.Name = "txtBatchDesc"
        Me.txtBatchDesc.Properties.Appearance.BackColor = CType(resources.GetObject("txtBatchDesc.Properties.Appearance.BackColor"), System.Drawing.Color)
        Me.txtBatchDesc.Properties.Appearance.Options.UseBackColor = True
        Me.txtBatchDesc.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        '
        'frmRTNCreateBatch
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CmdCancel
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.grpCreateBatch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNCreateBatch"
        Me.ShowInTaskbar = False
        CType(Me.txtBatchName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpCreateBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCreateBatch.ResumeLayout(False)
        Me.grpCreateBatch.PerformLayout()
        CType(Me.txtBatchDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtBatchName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpCreateBatch As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtBatchDesc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
