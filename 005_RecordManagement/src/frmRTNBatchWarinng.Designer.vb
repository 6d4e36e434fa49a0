<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNBatchWarinng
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNBatchWarinng))
        Me.CmdYes = New DevExpress.XtraEditors.SimpleButton()
        Me.lblYearName = New DevExpress.XtraEditors.LabelControl()
        Me.pnlYearDefinition = New DevExpress.XtraEditors.PanelControl()
        Me.cmdNO = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlYearDefinition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlYearDefinition.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdYes
        '
        Me.CmdYes.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdYes, "CmdYes")
        Me.CmdYes.Name = "CmdYes"
        '
        'lblYearName
        '
        resources.ApplyResources(Me.lblYearName, "lblYearName")
        Me.lblYearName.Name = "lblYearName"
        '
        'pnlYearDefinition
        '
        Me.pnlYearDefinition.Controls.Add(Me.lblYearName)
        resources.ApplyResources(Me.pnlYearDefinition, "pnlYearDefinition")
        Me.pnlYearDefinition.Name = "pnlYearDefinition"
        '
        'cmdNO
        '
        resources.ApplyResources(Me.cmdNO, "cmdNO")
        Me.cmdNO.Name = "cmdNO"
        '
        'frmRTNBatchWarinng
        '
        Me.AcceptButton = Me.cmdNO
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdNO
        Me.Controls.Add(Me.cmdNO)
        Me.Controls.Add(Me.pnlYearDefinition)
        Me.Controls.Add(Me.CmdYes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNBatchWarinng"
        Me.ShowInTaskbar = False
        CType(Me.pnlYearDefinition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlYearDefinition.ResumeLayout(False)
        Me.pnlYearDefinition.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmdYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblYearName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlYearDefinition As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdNO As DevExpress.XtraEditors.SimpleButton
End Class
