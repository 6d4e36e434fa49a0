<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLInstancesOnNetwork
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
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.gdinstances = New DevExpress.XtraGrid.GridControl()
        Me.gvinstances = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colINSTANCENAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVERSION = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cmdRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gdinstances, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvinstances, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Text = "SQL Server instances on this computer and the network:"
        Me.lblInfo.Size = New System.Drawing.Size(396, 13)
        '
        'gdinstances
        '
        Me.gdinstances.MainView = Me.gvinstances
        Me.gdinstances.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvinstances})
        Me.gdinstances.Location = New System.Drawing.Point(12, 32)
        Me.gdinstances.Name = "gdinstances"
        Me.gdinstances.Size = New System.Drawing.Size(396, 220)
        Me.gdinstances.TabIndex = 0
        '
        'gvinstances
        '
        Me.gvinstances.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colINSTANCENAME, Me.colVERSION})
        Me.gvinstances.GridControl = Me.gdinstances
        Me.gvinstances.Name = "gvinstances"
        Me.gvinstances.OptionsBehavior.Editable = False
        Me.gvinstances.OptionsView.ShowGroupPanel = False
        Me.gvinstances.OptionsView.ShowIndicator = False
        '
        'colINSTANCENAME
        '
        Me.colINSTANCENAME.Caption = "Instance"
        Me.colINSTANCENAME.FieldName = "INSTANCENAME"
        Me.colINSTANCENAME.Name = "colINSTANCENAME"
        Me.colINSTANCENAME.Visible = True
        Me.colINSTANCENAME.VisibleIndex = 0
        Me.colINSTANCENAME.Width = 260
        '
        'colVERSION
        '
        Me.colVERSION.Caption = "Version"
        Me.colVERSION.FieldName = "VERSION"
        Me.colVERSION.Name = "colVERSION"
        Me.colVERSION.Visible = True
        Me.colVERSION.VisibleIndex = 1
        Me.colVERSION.Width = 120
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Location = New System.Drawing.Point(12, 264)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(80, 25)
        Me.cmdRefresh.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(238, 264)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Text = "OK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(328, 264)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmSQLInstancesOnNetwork
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.gdinstances)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLInstancesOnNetwork"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL Server Instances"
        CType(Me.gdinstances, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvinstances, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdinstances As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvinstances As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colINSTANCENAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVERSION As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cmdRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
End Class
