<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuditNew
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
        Me.gdAudit = New DevExpress.XtraGrid.GridControl()
        Me.gvAudit = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colEVENTTIME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colUSERNAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEVENT = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colFILEPATH = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colREMARKS = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblCount = New DevExpress.XtraEditors.LabelControl()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gdAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAudit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gdAudit
        '
        Me.gdAudit.MainView = Me.gvAudit
        Me.gdAudit.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAudit})
        Me.gdAudit.Location = New System.Drawing.Point(12, 12)
        Me.gdAudit.Name = "gdAudit"
        Me.gdAudit.Size = New System.Drawing.Size(736, 420)
        Me.gdAudit.TabIndex = 0
        Me.gdAudit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'gvAudit
        '
        Me.gvAudit.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colEVENTTIME, Me.colUSERNAME, Me.colEVENT, Me.colFILEPATH, Me.colREMARKS})
        Me.gvAudit.GridControl = Me.gdAudit
        Me.gvAudit.Name = "gvAudit"
        Me.gvAudit.OptionsBehavior.Editable = False
        Me.gvAudit.OptionsView.ShowGroupPanel = False
        '
        'colEVENTTIME
        '
        Me.colEVENTTIME.Caption = "Date and time"
        Me.colEVENTTIME.FieldName = "EVENTTIME"
        Me.colEVENTTIME.Name = "colEVENTTIME"
        Me.colEVENTTIME.Visible = True
        Me.colEVENTTIME.VisibleIndex = 0
        Me.colEVENTTIME.Width = 120
        Me.colEVENTTIME.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.colEVENTTIME.DisplayFormat.FormatString = "g"
        '
        'colUSERNAME
        '
        Me.colUSERNAME.Caption = "User"
        Me.colUSERNAME.FieldName = "USERNAME"
        Me.colUSERNAME.Name = "colUSERNAME"
        Me.colUSERNAME.Visible = True
        Me.colUSERNAME.VisibleIndex = 1
        Me.colUSERNAME.Width = 100
        '
        'colEVENT
        '
        Me.colEVENT.Caption = "Event"
        Me.colEVENT.FieldName = "EVENT"
        Me.colEVENT.Name = "colEVENT"
        Me.colEVENT.Visible = True
        Me.colEVENT.VisibleIndex = 2
        Me.colEVENT.Width = 110
        '
        'colFILEPATH
        '
        Me.colFILEPATH.Caption = "Location"
        Me.colFILEPATH.FieldName = "FILEPATH"
        Me.colFILEPATH.Name = "colFILEPATH"
        Me.colFILEPATH.Visible = True
        Me.colFILEPATH.VisibleIndex = 3
        Me.colFILEPATH.Width = 260
        '
        'colREMARKS
        '
        Me.colREMARKS.Caption = "Remarks"
        Me.colREMARKS.FieldName = "REMARKS"
        Me.colREMARKS.Name = "colREMARKS"
        Me.colREMARKS.Visible = True
        Me.colREMARKS.VisibleIndex = 4
        Me.colREMARKS.Width = 140
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(12, 447)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = ""
        Me.lblCount.Size = New System.Drawing.Size(300, 13)
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(668, 442)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "Close"
        Me.cmdClose.Size = New System.Drawing.Size(80, 25)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmAuditNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(760, 480)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.gdAudit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmAuditNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audit Trail"
        CType(Me.gdAudit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAudit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gdAudit As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAudit As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colEVENTTIME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colUSERNAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colEVENT As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colFILEPATH As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colREMARKS As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lblCount As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
End Class
