<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExtendTrial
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExtendTrial))
        Me.grpRegistration = New DevExpress.XtraEditors.GroupControl()
        Me.lblFirst = New System.Windows.Forms.Label()
        Me.txtFirst = New DevExpress.XtraEditors.TextEdit()
        Me.lblLast = New System.Windows.Forms.Label()
        Me.txtLast = New DevExpress.XtraEditors.TextEdit()
        Me.txtkey = New DevExpress.XtraEditors.TextEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.CmdActivate = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpRegistration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRegistration.SuspendLayout()
        CType(Me.txtFirst.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLast.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtkey.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRegistration
        '
        Me.grpRegistration.AppearanceCaption.Font = CType(resources.GetObject("grpRegistration.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpRegistration.AppearanceCaption.Options.UseFont = True
        Me.grpRegistration.Controls.Add(Me.Label1)
        Me.grpRegistration.Controls.Add(Me.lblFirst)
        Me.grpRegistration.Controls.Add(Me.txtkey)
        Me.grpRegistration.Controls.Add(Me.txtFirst)
        Me.grpRegistration.Controls.Add(Me.lblLast)
        Me.grpRegistration.Controls.Add(Me.txtLast)
        resources.ApplyResources(Me.grpRegistration, "grpRegistration")
        Me.grpRegistration.Name = "grpRegistration"
        '
        'lblFirst
        '
        resources.ApplyResources(Me.lblFirst, "lblFirst")
        Me.lblFirst.BackColor = System.Drawing.Color.Transparent
        Me.lblFirst.ForeColor = System.Drawing.Color.Black
        Me.lblFirst.Name = "lblFirst"
        '
        'txtFirst
        '
        resources.ApplyResources(Me.txtFirst, "txtFirst")
        Me.txtFirst.Name = "txtFirst"
        Me.txtFirst.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.txtFirst.Properties.MaxLength = 100
        '
        'lblLast
        '
        resources.ApplyResources(Me.lblLast, "lblLast")
        Me.lblLast.BackColor = System.Drawing.Color.Transparent
        Me.lblLast.ForeColor = System.Drawing.Color.Black
        Me.lblLast.Name = "lblLast"
        '
        'txtLast
        '
        resources.ApplyResources(Me.txtLast, "txtLast")
        Me.txtLast.Name = "txtLast"
        Me.txtLast.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.txtLast.Properties.MaxLength = 100
        '
        'txtkey
        '
        resources.ApplyResources(Me.txtkey, "txtkey")
        Me.txtkey.Name = "txtkey"
        Me.txtkey.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtkey.Properties.MaxLength = 25
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Name = "Label1"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'CmdActivate
        '
        resources.ApplyResources(Me.CmdActivate, "CmdActivate")
        Me.CmdActivate.Name = "CmdActivate"
        '
        'frmExtendTrial
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CmdActivate)
        Me.Controls.Add(Me.grpRegistration)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmExtendTrial"
        CType(Me.grpRegistration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRegistration.ResumeLayout(False)
        Me.grpRegistration.PerformLayout()
        CType(Me.txtFirst.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLast.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtkey.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpRegistration As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblFirst As System.Windows.Forms.Label
    Friend WithEvents txtFirst As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLast As System.Windows.Forms.Label
    Friend WithEvents txtLast As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtkey As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CmdActivate As DevExpress.XtraEditors.SimpleButton
End Class
