<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNPropertySelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNPropertySelect))
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.grpProp = New DevExpress.XtraEditors.GroupControl()
        Me.clbxIndex = New DevExpress.XtraEditors.CheckedListBoxControl()
        CType(Me.grpProp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProp.SuspendLayout()
        CType(Me.clbxIndex, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'grpProp
        '
        Me.grpProp.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.grpProp.Controls.Add(Me.clbxIndex)
        resources.ApplyResources(Me.grpProp, "grpProp")
        Me.grpProp.Name = "grpProp"
        '
        'clbxIndex
        '
        Me.clbxIndex.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.clbxIndex.CheckOnClick = True
        resources.ApplyResources(Me.clbxIndex, "clbxIndex")
        Me.clbxIndex.ItemHeight = 17
        Me.clbxIndex.Name = "clbxIndex"
        '
        'frmRTNPropertySelect
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ControlBox = False
        Me.Controls.Add(Me.grpProp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmRTNPropertySelect"
        CType(Me.grpProp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProp.ResumeLayout(False)
        CType(Me.clbxIndex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpProp As DevExpress.XtraEditors.GroupControl
    Friend WithEvents clbxIndex As DevExpress.XtraEditors.CheckedListBoxControl
End Class
