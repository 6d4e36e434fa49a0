<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNCOUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNCOUser))
        Me.grpCOUSers = New DevExpress.XtraEditors.GroupControl()
        Me.MemoNotes = New DevExpress.XtraEditors.MemoEdit()
        Me.txtPhone = New DevExpress.XtraEditors.TextEdit()
        Me.lblPhone = New DevExpress.XtraEditors.LabelControl()
        Me.lblEmaildesc = New DevExpress.XtraEditors.LabelControl()
        Me.lblEmail = New DevExpress.XtraEditors.LabelControl()
        Me.txtEmail = New DevExpress.XtraEditors.TextEdit()
        Me.lblUserName = New DevExpress.XtraEditors.LabelControl()
        Me.lblNotes = New DevExpress.XtraEditors.LabelControl()
        Me.txtUser = New DevExpress.XtraEditors.TextEdit()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpCOUSers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCOUSers.SuspendLayout()
        CType(Me.MemoNotes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPhone.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpCOUSers
        '
        Me.grpCOUSers.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.grpCOUSers.Appearance.Options.UseBackColor = True
        Me.grpCOUSers.AppearanceCaption.Font = CType(resources.GetObject("grpCOUSers.AppearanceCaption.Font"), System.Drawing.Font)
        Me.grpCOUSers.AppearanceCaption.Options.UseFont = True
        Me.grpCOUSers.Controls.Add(Me.MemoNotes)
        Me.grpCOUSers.Controls.Add(Me.txtPhone)
        Me.grpCOUSers.Controls.Add(Me.lblPhone)
        Me.grpCOUSers.Controls.Add(Me.lblEmaildesc)
        Me.grpCOUSers.Controls.Add(Me.lblEmail)
        Me.grpCOUSers.Controls.Add(Me.txtEmail)
        Me.grpCOUSers.Controls.Add(Me.lblUserName)
        Me.grpCOUSers.Controls.Add(Me.lblNotes)
        Me.grpCOUSers.Controls.Add(Me.txtUser)
        resources.ApplyResources(Me.grpCOUSers, "grpCOUSers")
        Me.grpCOUSers.Name = "grpCOUSers"
        Me.grpCOUSers.ShowCaption = False
        '
        'MemoNotes
        '
        resources.ApplyResources(Me.MemoNotes, "MemoNotes")
        Me.MemoNotes.Name = "MemoNotes"
        Me.MemoNotes.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'txtPhone
        '
        resources.ApplyResources(Me.txtPhone, "txtPhone")
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Properties.MaxLength = 100
        '
        'lblPhone
        '
        Me.lblPhone.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblPhone.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.lblPhone, "lblPhone")
        Me.lblPhone.Name = "lblPhone"
        '
        'lblEmaildesc
        '
        Me.lblEmaildesc.Appearance.Font = CType(resources.GetObject("lblEmaildesc.Appearance.Font"), System.Drawing.Font)
        Me.lblEmaildesc.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblEmaildesc.Appearance.Options.UseFont = True
        Me.lblEmaildesc.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.lblEmaildesc, "lblEmaildesc")
        Me.lblEmaildesc.Name = "lblEmaildesc"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'txtEmail
        '
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Properties.MaxLength = 50
        '
        'lblUserName
        '
        Me.lblUserName.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblUserName.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.Name = "lblUserName"
        '
        'lblNotes
        '
        Me.lblNotes.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lblNotes.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me.lblNotes, "lblNotes")
        Me.lblNotes.Name = "lblNotes"
        '
        'txtUser
        '
        resources.ApplyResources(Me.txtUser, "txtUser")
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Properties.MaxLength = 50
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.Name = "cmdSave"
        '
        'frmRTNCOUser
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.grpCOUSers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNCOUser"
        CType(Me.grpCOUSers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCOUSers.ResumeLayout(False)
        Me.grpCOUSers.PerformLayout()
        CType(Me.MemoNotes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPhone.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpCOUSers As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblEmaildesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEmail As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtEmail As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblUserName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNotes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MemoNotes As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents txtPhone As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblPhone As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
End Class
