<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPropertySelect
	Inherits DevExpress.XtraEditors.XtraForm

	'XtraForm overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

  Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents trvProperty As DevExpress.XtraTreeList.TreeList
  Friend WithEvents grpProp As DevExpress.XtraEditors.GroupControl
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPropertySelect))
    Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
    Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
    Me.trvProperty = New DevExpress.XtraTreeList.TreeList()
    Me.grpProp = New DevExpress.XtraEditors.GroupControl()
    CType(Me.trvProperty, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.grpProp, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpProp.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnOk
    '
    resources.ApplyResources(Me.btnOk, "btnOk")
    Me.btnOk.Name = "btnOk"
    '
    'btnCancel
    '
    resources.ApplyResources(Me.btnCancel, "btnCancel")
    Me.btnCancel.Name = "btnCancel"
    '
    'trvProperty
    '
    resources.ApplyResources(Me.trvProperty, "trvProperty")
    Me.trvProperty.Name = "trvProperty"
    Me.trvProperty.OptionsBehavior.Editable = False
    Me.trvProperty.OptionsBehavior.EnableFiltering = True
    Me.trvProperty.OptionsMenu.EnableColumnMenu = False
    Me.trvProperty.OptionsMenu.EnableFooterMenu = False
    Me.trvProperty.OptionsSelection.MultiSelect = True
    Me.trvProperty.OptionsView.ShowCheckBoxes = True
    Me.trvProperty.OptionsView.ShowColumns = False
    Me.trvProperty.OptionsView.ShowHorzLines = False
    Me.trvProperty.OptionsView.ShowIndicator = False
    Me.trvProperty.OptionsView.ShowRoot = False
    Me.trvProperty.OptionsView.ShowVertLines = False
    '
    'grpProp
    '
    Me.grpProp.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.grpProp.Controls.Add(Me.trvProperty)
    resources.ApplyResources(Me.grpProp, "grpProp")
    Me.grpProp.Name = "grpProp"
    '
    'frmPropertySelect
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
    resources.ApplyResources(Me, "$this")
    Me.ControlBox = False
    Me.Controls.Add(Me.grpProp)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOk)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Name = "frmPropertySelect"
    CType(Me.trvProperty, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.grpProp, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpProp.ResumeLayout(False)
    Me.ResumeLayout(False)

End Sub
End Class
