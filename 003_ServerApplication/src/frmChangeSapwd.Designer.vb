<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeSapwd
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
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.lblPwd = New DevExpress.XtraEditors.LabelControl()
        Me.txtPwd = New DevExpress.XtraEditors.TextEdit()
        Me.lblConfirm = New DevExpress.XtraEditors.LabelControl()
        Me.txtConfirm = New DevExpress.XtraEditors.TextEdit()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtPwd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtConfirm.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Text = ""
        Me.lblInfo.Size = New System.Drawing.Size(376, 30)
        Me.lblInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        '
        'lblPwd
        '
        Me.lblPwd.Location = New System.Drawing.Point(12, 55)
        Me.lblPwd.Name = "lblPwd"
        Me.lblPwd.Text = "Password:"
        Me.lblPwd.Size = New System.Drawing.Size(100, 13)
        '
        'txtPwd
        '
        Me.txtPwd.Location = New System.Drawing.Point(128, 52)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.Size = New System.Drawing.Size(260, 20)
        Me.txtPwd.TabIndex = 0
        Me.txtPwd.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'lblConfirm
        '
        Me.lblConfirm.Location = New System.Drawing.Point(12, 85)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Text = "Confirm password:"
        Me.lblConfirm.Size = New System.Drawing.Size(100, 13)
        '
        'txtConfirm
        '
        Me.txtConfirm.Location = New System.Drawing.Point(128, 82)
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.Size = New System.Drawing.Size(260, 20)
        Me.txtConfirm.TabIndex = 1
        Me.txtConfirm.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(218, 125)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(308, 125)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmChangeSapwd
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 165)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.txtPwd)
        Me.Controls.Add(Me.lblPwd)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeSapwd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Password"
        CType(Me.txtPwd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtConfirm.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblPwd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtPwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblConfirm As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtConfirm As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
