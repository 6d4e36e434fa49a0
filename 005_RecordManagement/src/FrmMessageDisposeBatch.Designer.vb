<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMessageDisposeBatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMessageDisposeBatch))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.chkAgree = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdYes = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNo = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lblDispNotes = New DevExpress.XtraEditors.LabelControl()
        Me.txtDispoNotes = New DevExpress.XtraEditors.MemoEdit()
        CType(Me.chkAgree.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.txtDispoNotes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'chkAgree
        '
        resources.ApplyResources(Me.chkAgree, "chkAgree")
        Me.chkAgree.Name = "chkAgree"
        Me.chkAgree.Properties.Caption = resources.GetString("chkAgree.Properties.Caption")
        '
        'cmdYes
        '
        resources.ApplyResources(Me.cmdYes, "cmdYes")
        Me.cmdYes.Name = "cmdYes"
        '
        'cmdNo
        '
        resources.ApplyResources(Me.cmdNo, "cmdNo")
        Me.cmdNo.Name = "cmdNo"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.chkAgree)
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        resources.ApplyResources(Me.PanelControl1, "PanelControl1")
        Me.PanelControl1.Name = "PanelControl1"
        '
        'lblDispNotes
        '
        resources.ApplyResources(Me.lblDispNotes, "lblDispNotes")
        Me.lblDispNotes.Name = "lblDispNotes"
        Me.lblDispNotes.Tag = ""
        '
        'txtDispoNotes
        '
        resources.ApplyResources(Me.txtDispoNotes, "txtDispoNotes")
        Me.txtDispoNotes.Name = "txtDispoNotes"
        Me.txtDispoNotes.Properties.ScrollBars = System.Windows.Forms.ScrollBars.None
        '
        'FrmMessageDisposeBatch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.txtDispoNotes)
        Me.Controls.Add(Me.lblDispNotes)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMessageDisposeBatch"
        Me.ShowInTaskbar = False
        CType(Me.chkAgree.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.txtDispoNotes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkAgree As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cmdYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblDispNotes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDispoNotes As DevExpress.XtraEditors.MemoEdit
End Class
