<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBroadcastEmail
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
        Me.lblUsers = New DevExpress.XtraEditors.LabelControl()
        Me.clbUsers = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.chkAll = New DevExpress.XtraEditors.CheckEdit()
        Me.lblSubject = New DevExpress.XtraEditors.LabelControl()
        Me.txtSubject = New DevExpress.XtraEditors.TextEdit()
        Me.lblBody = New DevExpress.XtraEditors.LabelControl()
        Me.txtBody = New DevExpress.XtraEditors.MemoEdit()
        Me.cmdSend = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.clbUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAll.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSubject.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBody.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUsers
        '
        Me.lblUsers.Location = New System.Drawing.Point(12, 12)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Text = "Send to these users:"
        Me.lblUsers.Size = New System.Drawing.Size(200, 13)
        '
        'clbUsers
        '
        Me.clbUsers.Location = New System.Drawing.Point(12, 30)
        Me.clbUsers.Name = "clbUsers"
        Me.clbUsers.Size = New System.Drawing.Size(496, 140)
        Me.clbUsers.TabIndex = 0
        Me.clbUsers.CheckOnClick = True
        '
        'chkAll
        '
        Me.chkAll.Location = New System.Drawing.Point(10, 174)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Properties.Caption = "Select all"
        Me.chkAll.Size = New System.Drawing.Size(200, 19)
        Me.chkAll.TabIndex = 1
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(12, 202)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Text = "Subject:"
        Me.lblSubject.Size = New System.Drawing.Size(100, 13)
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(12, 220)
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(496, 20)
        Me.txtSubject.TabIndex = 2
        Me.txtSubject.Properties.MaxLength = 1000
        '
        'lblBody
        '
        Me.lblBody.Location = New System.Drawing.Point(12, 248)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Text = "Message:"
        Me.lblBody.Size = New System.Drawing.Size(100, 13)
        '
        'txtBody
        '
        Me.txtBody.Location = New System.Drawing.Point(12, 266)
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Size = New System.Drawing.Size(496, 160)
        Me.txtBody.TabIndex = 3
        '
        'cmdSend
        '
        Me.cmdSend.Location = New System.Drawing.Point(338, 436)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Text = "Send"
        Me.cmdSend.Size = New System.Drawing.Size(80, 25)
        Me.cmdSend.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(428, 436)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmBroadcastEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(520, 472)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.clbUsers)
        Me.Controls.Add(Me.lblUsers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBroadcastEmail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Broadcast E-mail"
        CType(Me.clbUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAll.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSubject.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBody.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblUsers As DevExpress.XtraEditors.LabelControl
    Friend WithEvents clbUsers As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents chkAll As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblSubject As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSubject As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblBody As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtBody As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cmdSend As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
