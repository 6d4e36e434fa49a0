<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddADUsers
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
        Me.gdADUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvADUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colUSERNAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colFULLNAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblGroups = New DevExpress.XtraEditors.LabelControl()
        Me.clbGroups = New DevExpress.XtraEditors.CheckedListBoxControl()
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gdADUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvADUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.clbGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUsers
        '
        Me.lblUsers.Location = New System.Drawing.Point(12, 12)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Text = "Select the directory users to add:"
        Me.lblUsers.Size = New System.Drawing.Size(300, 13)
        '
        'gdADUsers
        '
        Me.gdADUsers.MainView = Me.gvADUsers
        Me.gdADUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvADUsers})
        Me.gdADUsers.Location = New System.Drawing.Point(12, 30)
        Me.gdADUsers.Name = "gdADUsers"
        Me.gdADUsers.Size = New System.Drawing.Size(536, 230)
        Me.gdADUsers.TabIndex = 0
        '
        'gvADUsers
        '
        Me.gvADUsers.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colUSERNAME, Me.colFULLNAME, Me.colEMAIL})
        Me.gvADUsers.GridControl = Me.gdADUsers
        Me.gvADUsers.Name = "gvADUsers"
        Me.gvADUsers.OptionsBehavior.Editable = False
        Me.gvADUsers.OptionsView.ShowGroupPanel = False
        Me.gvADUsers.OptionsSelection.MultiSelect = True
        Me.gvADUsers.OptionsView.ShowIndicator = False
        '
        'colUSERNAME
        '
        Me.colUSERNAME.Caption = "User name"
        Me.colUSERNAME.FieldName = "USERNAME"
        Me.colUSERNAME.Name = "colUSERNAME"
        Me.colUSERNAME.Visible = True
        Me.colUSERNAME.VisibleIndex = 0
        Me.colUSERNAME.Width = 130
        '
        'colFULLNAME
        '
        Me.colFULLNAME.Caption = "Full name"
        Me.colFULLNAME.FieldName = "FULLNAME"
        Me.colFULLNAME.Name = "colFULLNAME"
        Me.colFULLNAME.Visible = True
        Me.colFULLNAME.VisibleIndex = 1
        Me.colFULLNAME.Width = 200
        '
        'colEMAIL
        '
        Me.colEMAIL.Caption = "E-mail"
        Me.colEMAIL.FieldName = "EMAIL"
        Me.colEMAIL.Name = "colEMAIL"
        Me.colEMAIL.Visible = True
        Me.colEMAIL.VisibleIndex = 2
        Me.colEMAIL.Width = 200
        '
        'lblGroups
        '
        Me.lblGroups.Location = New System.Drawing.Point(12, 272)
        Me.lblGroups.Name = "lblGroups"
        Me.lblGroups.Text = "Add the users to these groups:"
        Me.lblGroups.Size = New System.Drawing.Size(300, 13)
        '
        'clbGroups
        '
        Me.clbGroups.Location = New System.Drawing.Point(12, 290)
        Me.clbGroups.Name = "clbGroups"
        Me.clbGroups.Size = New System.Drawing.Size(536, 95)
        Me.clbGroups.TabIndex = 1
        Me.clbGroups.CheckOnClick = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(378, 395)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.Size = New System.Drawing.Size(80, 25)
        Me.cmdAdd.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(468, 395)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmAddADUsers
        '
        Me.AcceptButton = Me.cmdAdd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(560, 432)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.clbGroups)
        Me.Controls.Add(Me.lblGroups)
        Me.Controls.Add(Me.gdADUsers)
        Me.Controls.Add(Me.lblUsers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddADUsers"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Active Directory Users"
        CType(Me.gdADUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvADUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.clbGroups, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblUsers As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdADUsers As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvADUsers As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colUSERNAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colFULLNAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colEMAIL As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lblGroups As DevExpress.XtraEditors.LabelControl
    Friend WithEvents clbGroups As DevExpress.XtraEditors.CheckedListBoxControl
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
