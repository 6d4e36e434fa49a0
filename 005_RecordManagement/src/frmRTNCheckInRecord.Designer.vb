<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNCheckInRecord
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

    Friend WithEvents grpCOToUser As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtCINotes As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents lblCINotes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtReturnDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents lblReturnDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNCheckInRecord))
        Me.grpCOToUser = New DevExpress.XtraEditors.GroupControl()
        Me.lblReturnDate = New DevExpress.XtraEditors.LabelControl()
        Me.dtReturnDate = New DevExpress.XtraEditors.DateEdit()
        Me.lblCINotes = New DevExpress.XtraEditors.LabelControl()
        Me.txtCINotes = New DevExpress.XtraEditors.MemoEdit()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpCOToUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCOToUser.SuspendLayout()
        CType(Me.dtReturnDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtReturnDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCINotes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpCOToUser
        '
        Me.grpCOToUser.AllowHtmlText = True
        Me.grpCOToUser.Controls.Add(Me.lblReturnDate)
        Me.grpCOToUser.Controls.Add(Me.dtReturnDate)
        Me.grpCOToUser.Controls.Add(Me.lblCINotes)
        Me.grpCOToUser.Controls.Add(Me.txtCINotes)
        resources.ApplyResources(Me.grpCOToUser, "grpCOToUser")
        Me.grpCOToUser.Name = "grpCOToUser"
        '
        'lblReturnDate
        '
        Me.lblReturnDate.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblReturnDate.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblReturnDate, "lblReturnDate")
        Me.lblReturnDate.Name = "lblReturnDate"
        '
        'dtReturnDate
        '
        resources.ApplyResources(Me.dtReturnDate, "dtReturnDate")
        Me.dtReturnDate.Name = "dtReturnDate"
        Me.dtReturnDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtReturnDate.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtReturnDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'lblCINotes
        '
        Me.lblCINotes.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblCINotes.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblCINotes, "lblCINotes")
        Me.lblCINotes.Name = "lblCINotes"
        '
        'txtCINotes
        '
        resources.ApplyResources(Me.txtCINotes, "txtCINotes")
        Me.txtCINotes.Name = "txtCINotes"
        Me.txtCINotes.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOk
        '
        resources.ApplyResources(Me.cmdOk, "cmdOk")
        Me.cmdOk.Name = "cmdOk"
        '
        'frmRTNCheckInRecord
        '
        Me.AcceptButton = Me.cmdOk
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.grpCOToUser)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNCheckInRecord"
        Me.ShowInTaskbar = False
        CType(Me.grpCOToUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCOToUser.ResumeLayout(False)
        Me.grpCOToUser.PerformLayout()
        CType(Me.dtReturnDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtReturnDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCINotes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
