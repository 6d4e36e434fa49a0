<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNProfileIndexes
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNProfileIndexes))
        Me.pnlProfile = New DevExpress.XtraEditors.PanelControl()
        Me.lkpProperty = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblProperty = New DevExpress.XtraEditors.LabelControl()
        Me.lkpProflie = New DevExpress.XtraEditors.LookUpEdit()
        Me.lblProfile = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProfile.SuspendLayout()
        CType(Me.lkpProperty.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lkpProflie.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProfile
        '
        Me.pnlProfile.Controls.Add(Me.lkpProperty)
        Me.pnlProfile.Controls.Add(Me.lblProperty)
        Me.pnlProfile.Controls.Add(Me.lkpProflie)
        Me.pnlProfile.Controls.Add(Me.lblProfile)
        resources.ApplyResources(Me.pnlProfile, "pnlProfile")
        Me.pnlProfile.Name = "pnlProfile"
        '
        'lkpProperty
        '
        resources.ApplyResources(Me.lkpProperty, "lkpProperty")
        Me.lkpProperty.Name = "lkpProperty"
        Me.lkpProperty.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("lkpProperty.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'lblProperty
        '
        resources.ApplyResources(Me.lblProperty, "lblProperty")
        Me.lblProperty.Name = "lblProperty"
        '
        'lkpProflie
        '
        resources.ApplyResources(Me.lkpProflie, "lkpProflie")
        Me.lkpProflie.Name = "lkpProflie"
        Me.lkpProflie.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("lkpProflie.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'lblProfile
        '
        resources.ApplyResources(Me.lblProfile, "lblProfile")
        Me.lblProfile.Name = "lblProfile"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'frmRTNProfileIndexes
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.pnlProfile)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.None
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNProfileIndexes"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.pnlProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProfile.ResumeLayout(False)
        Me.pnlProfile.PerformLayout()
        CType(Me.lkpProperty.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lkpProflie.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents pnlProfile As DevExpress.XtraEditors.PanelControl
	Friend WithEvents lkpProperty As DevExpress.XtraEditors.LookUpEdit
	Friend WithEvents lblProperty As DevExpress.XtraEditors.LabelControl
	Friend WithEvents lkpProflie As DevExpress.XtraEditors.LookUpEdit
	Friend WithEvents lblProfile As DevExpress.XtraEditors.LabelControl
	Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
End Class
