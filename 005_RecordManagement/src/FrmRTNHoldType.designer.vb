<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRTNHoldType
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRTNHoldType))
        Me.cmdCancelHoldType = New DevExpress.XtraEditors.SimpleButton()
        Me.lblHoldType = New DevExpress.XtraEditors.LabelControl()
        Me.txtHoldtypeName = New DevExpress.XtraEditors.TextEdit()
        Me.pnlHoldType = New DevExpress.XtraEditors.PanelControl()
        Me.cmdSaveHoldtype = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtHoldtypeName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHoldType.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancelHoldType
        '
        Me.cmdCancelHoldType.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancelHoldType, "cmdCancelHoldType")
        Me.cmdCancelHoldType.Name = "cmdCancelHoldType"
        '
        'lblHoldType
        '
        resources.ApplyResources(Me.lblHoldType, "lblHoldType")
        Me.lblHoldType.Name = "lblHoldType"
        Me.lblHoldType.Tag = ""
        '
        'txtHoldtypeName
        '
        resources.ApplyResources(Me.txtHoldtypeName, "txtHoldtypeName")
        Me.txtHoldtypeName.Name = "txtHoldtypeName"
        '
        'pnlHoldType
        '
        Me.pnlHoldType.Controls.Add(Me.txtHoldtypeName)
        Me.pnlHoldType.Controls.Add(Me.lblHoldType)
        resources.ApplyResources(Me.pnlHoldType, "pnlHoldType")
        Me.pnlHoldType.Name = "pnlHoldType"
        '
        'cmdSaveHoldtype
        '
        resources.ApplyResources(Me.cmdSaveHoldtype, "cmdSaveHoldtype")
        Me.cmdSaveHoldtype.Name = "cmdSaveHoldtype"
        '
        'FrmRTNHoldType
        '
        Me.AcceptButton = Me.cmdSaveHoldtype
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancelHoldType
        Me.Controls.Add(Me.cmdSaveHoldtype)
        Me.Controls.Add(Me.pnlHoldType)
        Me.Controls.Add(Me.cmdCancelHoldType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRTNHoldType"
        Me.ShowInTaskbar = False
        CType(Me.txtHoldtypeName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlHoldType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHoldType.ResumeLayout(False)
        Me.pnlHoldType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdCancelHoldType As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblHoldType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtHoldtypeName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents pnlHoldType As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdSaveHoldtype As DevExpress.XtraEditors.SimpleButton
End Class
