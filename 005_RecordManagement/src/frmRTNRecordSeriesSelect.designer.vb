<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTNRecordSeriesSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNRecordSeriesSelect))
        Me.trvRecordSeries = New DevExpress.XtraTreeList.TreeList()
        Me.cmdOk = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.trvRecordSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trvRecordSeries
        '
        Me.trvRecordSeries.Appearance.HeaderPanel.Font = CType(resources.GetObject("trvRecordSeries.Appearance.HeaderPanel.Font"), System.Drawing.Font)
        Me.trvRecordSeries.Appearance.HeaderPanel.Options.UseFont = True
        resources.ApplyResources(Me.trvRecordSeries, "trvRecordSeries")
        Me.trvRecordSeries.KeyFieldName = ""
        Me.trvRecordSeries.Name = "trvRecordSeries"
        Me.trvRecordSeries.OptionsBehavior.AllowIncrementalSearch = True
        Me.trvRecordSeries.OptionsBehavior.AutoNodeHeight = False
        Me.trvRecordSeries.OptionsBehavior.Editable = False
        Me.trvRecordSeries.OptionsMenu.EnableColumnMenu = False
        Me.trvRecordSeries.OptionsMenu.EnableFooterMenu = False
        Me.trvRecordSeries.OptionsSelection.InvertSelection = True
        Me.trvRecordSeries.OptionsView.ShowIndicator = False
        Me.trvRecordSeries.ParentFieldName = ""
        '
        'cmdOk
        '
        resources.ApplyResources(Me.cmdOk, "cmdOk")
        Me.cmdOk.Name = "cmdOk"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'frmRTNRecordSeriesSelect
        '
        Me.AcceptButton = Me.cmdOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.trvRecordSeries)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRTNRecordSeriesSelect"
        CType(Me.trvRecordSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trvRecordSeries As DevExpress.XtraTreeList.TreeList
    Friend WithEvents cmdOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
