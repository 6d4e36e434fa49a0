<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivation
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
        Me.CmdActivate = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.grpRegistration = New DevExpress.XtraEditors.GroupControl()
        Me.grpKeys = New DevExpress.XtraEditors.GroupControl()
        Me.lblFName = New DevExpress.XtraEditors.LabelControl()
        Me.txtFName = New DevExpress.XtraEditors.TextEdit()
        Me.lblLName = New DevExpress.XtraEditors.LabelControl()
        Me.txtLName = New DevExpress.XtraEditors.TextEdit()
        Me.lblEmail = New DevExpress.XtraEditors.LabelControl()
        Me.txtEmail = New DevExpress.XtraEditors.TextEdit()
        Me.lblCompany = New DevExpress.XtraEditors.LabelControl()
        Me.txtCompany = New DevExpress.XtraEditors.TextEdit()
        Me.grpFirstLast = New DevExpress.XtraEditors.GroupControl()
        Me.lblFirstOA = New DevExpress.XtraEditors.LabelControl()
        Me.txtFirstOA = New DevExpress.XtraEditors.TextEdit()
        Me.lblLastOA = New DevExpress.XtraEditors.LabelControl()
        Me.txtLastOA = New DevExpress.XtraEditors.TextEdit()
        Me.grpKey = New DevExpress.XtraEditors.GroupControl()
        Me.lblKey = New DevExpress.XtraEditors.LabelControl()
        Me.lblLast = New DevExpress.XtraEditors.LabelControl()
        Me.txtFirst = New DevExpress.XtraEditors.TextEdit()
        Me.txtLast = New DevExpress.XtraEditors.TextEdit()
        Me.lblFirst = New DevExpress.XtraEditors.LabelControl()
        Me.txtkey = New DevExpress.XtraEditors.TextEdit()
        Me.gdKeys = New DevExpress.XtraGrid.GridControl()
        Me.gvKeys = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colPRODUCT = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colKEY = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.grpRegistration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCompany.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFirstLast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFirstOA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLastOA.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFirst.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLast.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtkey.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRegistration.SuspendLayout()
        Me.grpKeys.SuspendLayout()
        Me.grpFirstLast.SuspendLayout()
        Me.grpKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdActivate
        '
        Me.CmdActivate.Location = New System.Drawing.Point(278, 310)
        Me.CmdActivate.Name = "CmdActivate"
        Me.CmdActivate.Text = "Activate"
        Me.CmdActivate.Size = New System.Drawing.Size(80, 25)
        Me.CmdActivate.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(368, 310)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'grpRegistration
        '
        Me.grpRegistration.Controls.Add(Me.lblFName)
        Me.grpRegistration.Controls.Add(Me.txtFName)
        Me.grpRegistration.Controls.Add(Me.lblLName)
        Me.grpRegistration.Controls.Add(Me.txtLName)
        Me.grpRegistration.Controls.Add(Me.lblEmail)
        Me.grpRegistration.Controls.Add(Me.txtEmail)
        Me.grpRegistration.Controls.Add(Me.lblCompany)
        Me.grpRegistration.Controls.Add(Me.txtCompany)
        Me.grpRegistration.Location = New System.Drawing.Point(0, 0)
        Me.grpRegistration.Name = "grpRegistration"
        Me.grpRegistration.Text = "Registration"
        Me.grpRegistration.Size = New System.Drawing.Size(460, 140)
        Me.grpRegistration.TabIndex = 0
        Me.grpRegistration.Dock = System.Windows.Forms.DockStyle.Top
        '
        'grpKeys
        '
        Me.grpKeys.Controls.Add(Me.grpFirstLast)
        Me.grpKeys.Controls.Add(Me.grpKey)
        Me.grpKeys.Controls.Add(Me.gdKeys)
        Me.grpKeys.Location = New System.Drawing.Point(0, 140)
        Me.grpKeys.Name = "grpKeys"
        Me.grpKeys.Text = "Activation"
        Me.grpKeys.Size = New System.Drawing.Size(460, 160)
        Me.grpKeys.TabIndex = 1
        Me.grpKeys.Dock = System.Windows.Forms.DockStyle.Top
        '
        'lblFName
        '
        Me.lblFName.Location = New System.Drawing.Point(12, 31)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Text = "First name:"
        Me.lblFName.Size = New System.Drawing.Size(100, 13)
        '
        'txtFName
        '
        Me.txtFName.Location = New System.Drawing.Point(120, 28)
        Me.txtFName.Name = "txtFName"
        Me.txtFName.Size = New System.Drawing.Size(320, 20)
        Me.txtFName.TabIndex = 0
        Me.txtFName.Properties.MaxLength = 100
        '
        'lblLName
        '
        Me.lblLName.Location = New System.Drawing.Point(12, 59)
        Me.lblLName.Name = "lblLName"
        Me.lblLName.Text = "Last name:"
        Me.lblLName.Size = New System.Drawing.Size(100, 13)
        '
        'txtLName
        '
        Me.txtLName.Location = New System.Drawing.Point(120, 56)
        Me.txtLName.Name = "txtLName"
        Me.txtLName.Size = New System.Drawing.Size(320, 20)
        Me.txtLName.TabIndex = 1
        Me.txtLName.Properties.MaxLength = 100
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(12, 87)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Text = "E-mail:"
        Me.lblEmail.Size = New System.Drawing.Size(100, 13)
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(120, 84)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(320, 20)
        Me.txtEmail.TabIndex = 2
        Me.txtEmail.Properties.MaxLength = 255
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(12, 115)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Text = "Company:"
        Me.lblCompany.Size = New System.Drawing.Size(100, 13)
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(120, 112)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(320, 20)
        Me.txtCompany.TabIndex = 3
        Me.txtCompany.Properties.MaxLength = 200
        '
        'grpFirstLast
        '
        Me.grpFirstLast.Controls.Add(Me.lblFirstOA)
        Me.grpFirstLast.Controls.Add(Me.txtFirstOA)
        Me.grpFirstLast.Controls.Add(Me.lblLastOA)
        Me.grpFirstLast.Controls.Add(Me.txtLastOA)
        Me.grpFirstLast.Location = New System.Drawing.Point(8, 25)
        Me.grpFirstLast.Name = "grpFirstLast"
        Me.grpFirstLast.Size = New System.Drawing.Size(444, 30)
        Me.grpFirstLast.TabIndex = 0
        Me.grpFirstLast.ShowCaption = False
        Me.grpFirstLast.Visible = False
        '
        'lblFirstOA
        '
        Me.lblFirstOA.Location = New System.Drawing.Point(6, 9)
        Me.lblFirstOA.Name = "lblFirstOA"
        Me.lblFirstOA.Text = "First name:"
        Me.lblFirstOA.Size = New System.Drawing.Size(70, 13)
        '
        'txtFirstOA
        '
        Me.txtFirstOA.Location = New System.Drawing.Point(80, 5)
        Me.txtFirstOA.Name = "txtFirstOA"
        Me.txtFirstOA.Size = New System.Drawing.Size(130, 20)
        Me.txtFirstOA.TabIndex = 0
        '
        'lblLastOA
        '
        Me.lblLastOA.Location = New System.Drawing.Point(220, 9)
        Me.lblLastOA.Name = "lblLastOA"
        Me.lblLastOA.Text = "Last name:"
        Me.lblLastOA.Size = New System.Drawing.Size(70, 13)
        '
        'txtLastOA
        '
        Me.txtLastOA.Location = New System.Drawing.Point(300, 5)
        Me.txtLastOA.Name = "txtLastOA"
        Me.txtLastOA.Size = New System.Drawing.Size(136, 20)
        Me.txtLastOA.TabIndex = 1
        '
        'grpKey
        '
        Me.grpKey.Controls.Add(Me.lblKey)
        Me.grpKey.Controls.Add(Me.lblLast)
        Me.grpKey.Controls.Add(Me.txtFirst)
        Me.grpKey.Controls.Add(Me.txtLast)
        Me.grpKey.Controls.Add(Me.lblFirst)
        Me.grpKey.Controls.Add(Me.txtkey)
        Me.grpKey.Location = New System.Drawing.Point(8, 25)
        Me.grpKey.Name = "grpKey"
        Me.grpKey.Text = "Activation key"
        Me.grpKey.Size = New System.Drawing.Size(444, 60)
        Me.grpKey.TabIndex = 1
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(10, 31)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Text = "Key:"
        Me.lblKey.Size = New System.Drawing.Size(90, 13)
        '
        'lblLast
        '
        Me.lblLast.Location = New System.Drawing.Point(10, 33)
        Me.lblLast.Name = "lblLast"
        Me.lblLast.Text = "First / last name:"
        Me.lblLast.Size = New System.Drawing.Size(95, 13)
        Me.lblLast.Visible = False
        '
        'txtFirst
        '
        Me.txtFirst.Location = New System.Drawing.Point(110, 58)
        Me.txtFirst.Name = "txtFirst"
        Me.txtFirst.Size = New System.Drawing.Size(155, 20)
        Me.txtFirst.TabIndex = 1
        Me.txtFirst.Visible = False
        '
        'txtLast
        '
        Me.txtLast.Location = New System.Drawing.Point(275, 58)
        Me.txtLast.Name = "txtLast"
        Me.txtLast.Size = New System.Drawing.Size(155, 20)
        Me.txtLast.TabIndex = 2
        Me.txtLast.Visible = False
        '
        'lblFirst
        '
        Me.lblFirst.Location = New System.Drawing.Point(10, 61)
        Me.lblFirst.Name = "lblFirst"
        Me.lblFirst.Text = "Key:"
        Me.lblFirst.Size = New System.Drawing.Size(90, 13)
        Me.lblFirst.Visible = False
        '
        'txtkey
        '
        Me.txtkey.Location = New System.Drawing.Point(110, 28)
        Me.txtkey.Name = "txtkey"
        Me.txtkey.Size = New System.Drawing.Size(320, 20)
        Me.txtkey.TabIndex = 0
        Me.txtkey.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtkey.Properties.MaxLength = 29
        '
        'gdKeys
        '
        Me.gdKeys.MainView = Me.gvKeys
        Me.gdKeys.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvKeys})
        Me.gdKeys.Location = New System.Drawing.Point(8, 90)
        Me.gdKeys.Name = "gdKeys"
        Me.gdKeys.Size = New System.Drawing.Size(444, 64)
        Me.gdKeys.TabIndex = 2
        '
        'gvKeys
        '
        Me.gvKeys.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colPRODUCT, Me.colKEY})
        Me.gvKeys.GridControl = Me.gdKeys
        Me.gvKeys.Name = "gvKeys"
        Me.gvKeys.OptionsBehavior.Editable = False
        Me.gvKeys.OptionsView.ShowGroupPanel = False
        Me.gvKeys.OptionsView.ShowIndicator = False
        '
        'colPRODUCT
        '
        Me.colPRODUCT.Caption = "Product"
        Me.colPRODUCT.FieldName = "PRODUCT"
        Me.colPRODUCT.Name = "colPRODUCT"
        Me.colPRODUCT.Visible = True
        Me.colPRODUCT.VisibleIndex = 0
        Me.colPRODUCT.Width = 150
        '
        'colKEY
        '
        Me.colKEY.Caption = "Activation key"
        Me.colKEY.FieldName = "KEY"
        Me.colKEY.Name = "colKEY"
        Me.colKEY.Visible = True
        Me.colKEY.VisibleIndex = 1
        Me.colKEY.Width = 280
        '
        'frmActivation
        '
        Me.AcceptButton = Me.CmdActivate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(460, 345)
        Me.Controls.Add(Me.grpKeys)
        Me.Controls.Add(Me.grpRegistration)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CmdActivate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activation"
        CType(Me.grpRegistration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCompany.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpFirstLast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFirstOA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLastOA.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFirst.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLast.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtkey.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvKeys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRegistration.ResumeLayout(False)
        Me.grpKeys.ResumeLayout(False)
        Me.grpFirstLast.ResumeLayout(False)
        Me.grpKey.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmdActivate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpRegistration As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpKeys As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblFName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtLName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblEmail As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtEmail As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblCompany As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtCompany As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpFirstLast As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblFirstOA As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFirstOA As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLastOA As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtLastOA As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpKey As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblKey As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblLast As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtFirst As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtLast As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblFirst As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtkey As DevExpress.XtraEditors.TextEdit
    Friend WithEvents gdKeys As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvKeys As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colPRODUCT As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colKEY As DevExpress.XtraGrid.Columns.GridColumn
End Class
