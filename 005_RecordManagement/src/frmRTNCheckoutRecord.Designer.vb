<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNCheckoutRecord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNCheckoutRecord))
        Me.grpCOToUser = New DevExpress.XtraEditors.GroupControl()
        Me.LkpUserList = New DevExpress.XtraEditors.LookUpEdit()
        Me.chkCOEmailReminder = New DevExpress.XtraEditors.CheckEdit()
        Me.dtDueDate = New DevExpress.XtraEditors.DateEdit()
        Me.lblCONotes = New DevExpress.XtraEditors.LabelControl()
        Me.lblCOUser = New DevExpress.XtraEditors.LabelControl()
        Me.txtCONotes = New DevExpress.XtraEditors.MemoEdit()
        Me.lblDueDate = New DevExpress.XtraEditors.LabelControl()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.grpCOToUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCOToUser.SuspendLayout()
        CType(Me.LkpUserList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtDueDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtDueDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCONotes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpCOToUser
        '
        Me.grpCOToUser.AllowHtmlText = True
        Me.grpCOToUser.Controls.Add(Me.LkpUserList)
        Me.grpCOToUser.Controls.Add(Me.chkCOEmailReminder)
        Me.grpCOToUser.Controls.Add(Me.dtDueDate)
        Me.grpCOToUser.Controls.Add(Me.lblCONotes)
        Me.grpCOToUser.Controls.Add(Me.lblCOUser)
        Me.grpCOToUser.Controls.Add(Me.txtCONotes)
        Me.grpCOToUser.Controls.Add(Me.lblDueDate)
        resources.ApplyResources(Me.grpCOToUser, "grpCOToUser")
        Me.grpCOToUser.Name = "grpCOToUser"
        '
        'LkpUserList
        '
        resources.ApplyResources(Me.LkpUserList, "LkpUserList")
        Me.LkpUserList.Name = "LkpUserList"
        Me.LkpUserList.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("LkpUserList.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.LkpUserList.Properties.NullText = resources.GetString("LkpUserList.Properties.NullText")
        Me.LkpUserList.Properties.ShowHeader = False
        '
        'chkCOEmailReminder
        '
        resources.ApplyResources(Me.chkCOEmailReminder, "chkCOEmailReminder")
        Me.chkCOEmailReminder.Name = "chkCOEmailReminder"
        Me.chkCOEmailReminder.Properties.Caption = resources.GetString("chkCOEmailReminder.Properties.Caption")
        '
        'dtDueDate
        '
        resources.ApplyResources(Me.dtDueDate, "dtDueDate")
        Me.dtDueDate.Name = "dtDueDate"
        Me.dtDueDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dtDueDate.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.dtDueDate.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        '
        'lblCONotes
        '
        Me.lblCONotes.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblCONotes.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblCONotes, "lblCONotes")
        Me.lblCONotes.Name = "lblCONotes"
        '
        'lblCOUser
        '
        Me.lblCOUser.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblCOUser.Appearance.Options.UseBackColor = True
        resources.ApplyResources(Me.lblCOUser, "lblCOUser")
        Me.lblCOUser.Name = "lblCOUser"
        '
        'txtCONotes
        '
        resources.ApplyResources(Me.txtCONotes, "txtCONotes")
        Me.txtCONotes.Name = "txtCONotes"
        Me.txtCONotes.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'lblDueDate
        '
        Me.lblDueDate.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lblDueDate.Appearance.Options.UseBackColor = True
        Me.lblDueDate.Appearance.Options.UseTextOptions = True
        Me.lblDueDate.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        resources.ApplyResources(Me.lblDueDate, "lblDueDate")
        Me.lblDueDate.Name = "lblDueDate"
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
        'frmRTNCheckoutRecord
        '
        Me.AcceptButton = Me.cmdOk
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.grpCOToUser)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNCheckoutRecord"
        Me.ShowInTaskbar = False
        CType(Me.grpCOToUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCOToUser.ResumeLayout(False)
        Me.grpCOToUser.PerformLayout()
        CType(Me.LkpUserList.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCOEmailReminder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtDueDate.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtDueDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCONotes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpCOToUser As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtCONotes As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents lblCONotes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCOUser As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtDueDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents lblDueDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkCOEmailReminder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LkpUserList As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
End Class
