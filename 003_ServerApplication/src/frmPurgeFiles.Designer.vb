<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPurgeFiles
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
        Me.lblPurge = New DevExpress.XtraEditors.LabelControl()
        Me.dtpPurgeDate = New DevExpress.XtraEditors.DateEdit()
        Me.cmdPurge = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.dtpPurgeDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPurge
        '
        Me.lblPurge.Location = New System.Drawing.Point(12, 12)
        Me.lblPurge.Name = "lblPurge"
        Me.lblPurge.Text = "Permanently delete the documents of the recycle bin last changed before:"
        Me.lblPurge.Size = New System.Drawing.Size(356, 30)
        Me.lblPurge.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        '
        'dtpPurgeDate
        '
        Me.dtpPurgeDate.Location = New System.Drawing.Point(12, 44)
        Me.dtpPurgeDate.Name = "dtpPurgeDate"
        Me.dtpPurgeDate.Size = New System.Drawing.Size(150, 20)
        Me.dtpPurgeDate.TabIndex = 0
        '
        'cmdPurge
        '
        Me.cmdPurge.Location = New System.Drawing.Point(198, 76)
        Me.cmdPurge.Name = "cmdPurge"
        Me.cmdPurge.Text = "Purge"
        Me.cmdPurge.Size = New System.Drawing.Size(80, 25)
        Me.cmdPurge.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(288, 76)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmPurgeFiles
        '
        Me.AcceptButton = Me.cmdPurge
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(380, 110)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPurge)
        Me.Controls.Add(Me.dtpPurgeDate)
        Me.Controls.Add(Me.lblPurge)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPurgeFiles"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Purge Files"
        CType(Me.dtpPurgeDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPurge As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtpPurgeDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents cmdPurge As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
