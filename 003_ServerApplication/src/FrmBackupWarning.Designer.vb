<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBackupWarning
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
        Me.lblWarning = New DevExpress.XtraEditors.LabelControl()
        Me.chkDontShow = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.chkDontShow.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(12, 12)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Text = "No backup of the repository is scheduled. Schedule a full backup, and incremental backups if you need them, on the Backup page so that the documents and the database can be restored after a failure."
        Me.lblWarning.Size = New System.Drawing.Size(396, 56)
        Me.lblWarning.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        '
        'chkDontShow
        '
        Me.chkDontShow.Location = New System.Drawing.Point(10, 76)
        Me.chkDontShow.Name = "chkDontShow"
        Me.chkDontShow.Properties.Caption = "Do not show this warning again"
        Me.chkDontShow.Size = New System.Drawing.Size(300, 19)
        Me.chkDontShow.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(328, 104)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        'FrmBackupWarning
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(420, 140)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkDontShow)
        Me.Controls.Add(Me.lblWarning)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBackupWarning"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup"
        CType(Me.chkDontShow.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblWarning As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkDontShow As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
End Class
