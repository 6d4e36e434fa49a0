<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOCRSummary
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
        Me.lblTitle = New DevExpress.XtraEditors.LabelControl()
        Me.gdOCR = New DevExpress.XtraGrid.GridControl()
        Me.gvOCR = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colFILENAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colFILEPATH = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colIMPORTDATE = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.lblCount = New DevExpress.XtraEditors.LabelControl()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.gdOCR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvOCR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = ""
        Me.lblTitle.Size = New System.Drawing.Size(400, 13)
        '
        'gdOCR
        '
        Me.gdOCR.MainView = Me.gvOCR
        Me.gdOCR.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvOCR})
        Me.gdOCR.Location = New System.Drawing.Point(12, 32)
        Me.gdOCR.Name = "gdOCR"
        Me.gdOCR.Size = New System.Drawing.Size(676, 366)
        Me.gdOCR.TabIndex = 0
        Me.gdOCR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'gvOCR
        '
        Me.gvOCR.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFILENAME, Me.colFILEPATH, Me.colIMPORTDATE})
        Me.gvOCR.GridControl = Me.gdOCR
        Me.gvOCR.Name = "gvOCR"
        Me.gvOCR.OptionsBehavior.Editable = False
        Me.gvOCR.OptionsView.ShowGroupPanel = False
        '
        'colFILENAME
        '
        Me.colFILENAME.Caption = "File name"
        Me.colFILENAME.FieldName = "FILENAME"
        Me.colFILENAME.Name = "colFILENAME"
        Me.colFILENAME.Visible = True
        Me.colFILENAME.VisibleIndex = 0
        Me.colFILENAME.Width = 180
        '
        'colFILEPATH
        '
        Me.colFILEPATH.Caption = "Location"
        Me.colFILEPATH.FieldName = "FILEPATH"
        Me.colFILEPATH.Name = "colFILEPATH"
        Me.colFILEPATH.Visible = True
        Me.colFILEPATH.VisibleIndex = 1
        Me.colFILEPATH.Width = 340
        '
        'colIMPORTDATE
        '
        Me.colIMPORTDATE.Caption = "Imported"
        Me.colIMPORTDATE.FieldName = "IMPORTDATE"
        Me.colIMPORTDATE.Name = "colIMPORTDATE"
        Me.colIMPORTDATE.Visible = True
        Me.colIMPORTDATE.VisibleIndex = 2
        Me.colIMPORTDATE.Width = 120
        Me.colIMPORTDATE.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.colIMPORTDATE.DisplayFormat.FormatString = "g"
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(12, 412)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = ""
        Me.lblCount.Size = New System.Drawing.Size(300, 13)
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(608, 406)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "Close"
        Me.cmdClose.Size = New System.Drawing.Size(80, 25)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmOCRSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(700, 440)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.gdOCR)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.Name = "frmOCRSummary"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OCR Summary"
        CType(Me.gdOCR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvOCR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents gdOCR As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvOCR As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colFILENAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colFILEPATH As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colIMPORTDATE As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents lblCount As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
End Class
