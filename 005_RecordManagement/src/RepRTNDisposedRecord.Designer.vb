<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepRTNDisposedRecord
    Inherits DevExpress.XtraReports.UI.XtraReport

	'XtraReport overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the DevExpress Report Designer
	'It can be modified using the DevExpress Report Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepRTNDisposedRecord))
    Me.Detail = New DevExpress.XtraReports.UI.DetailBand()
    Me.xrTable1 = New DevExpress.XtraReports.UI.XRTable()
    Me.XrTableRow4 = New DevExpress.XtraReports.UI.XRTableRow()
    Me.lblFileNameValue = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblRetentionValue = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblDateRangeValue = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblVolumeValue = New DevExpress.XtraReports.UI.XRTableCell()
    Me.TopMargin = New DevExpress.XtraReports.UI.TopMarginBand()
    Me.lblBatchNoValue = New DevExpress.XtraReports.UI.XRLabel()
    Me.lblBatchNo = New DevExpress.XtraReports.UI.XRLabel()
    Me.PageInfoCurrDate = New DevExpress.XtraReports.UI.XRPageInfo()
    Me.lblAddress = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel1 = New DevExpress.XtraReports.UI.XRLabel()
    Me.TableHeader = New DevExpress.XtraReports.UI.XRTable()
    Me.XrTableRow1 = New DevExpress.XtraReports.UI.XRTableRow()
    Me.lblNotice = New DevExpress.XtraReports.UI.XRTableCell()
    Me.XrTableRow2 = New DevExpress.XtraReports.UI.XRTableRow()
    Me.lblRecordType = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblRecordTypeValue = New DevExpress.XtraReports.UI.XRTableCell()
    Me.XrTableRow3 = New DevExpress.XtraReports.UI.XRTableRow()
    Me.lblRecordList = New DevExpress.XtraReports.UI.XRTableCell()
    Me.xrTable4 = New DevExpress.XtraReports.UI.XRTable()
    Me.xrTableRow14 = New DevExpress.XtraReports.UI.XRTableRow()
    Me.lblTitle = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblRetention = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblInclusivedates = New DevExpress.XtraReports.UI.XRTableCell()
    Me.lblVolume = New DevExpress.XtraReports.UI.XRTableCell()
    Me.BottomMargin = New DevExpress.XtraReports.UI.BottomMarginBand()
    Me.XrLabel5 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel4 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel3 = New DevExpress.XtraReports.UI.XRLabel()
    Me.lblReportGen = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel2 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrPageInfo1 = New DevExpress.XtraReports.UI.XRPageInfo()
    Me.ReportFooter = New DevExpress.XtraReports.UI.ReportFooterBand()
    Me.XrLabel15 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel14 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLine5 = New DevExpress.XtraReports.UI.XRLine()
    Me.XrLabel13 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel12 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel9 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLabel11 = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrLine4 = New DevExpress.XtraReports.UI.XRLine()
    Me.XrLabel10 = New DevExpress.XtraReports.UI.XRLabel()
    Me.lblVolumeReportSum = New DevExpress.XtraReports.UI.XRLabel()
    Me.lblTotalVolume = New DevExpress.XtraReports.UI.XRLabel()
    Me.XrPanel1 = New DevExpress.XtraReports.UI.XRPanel()
    Me.PageFooter = New DevExpress.XtraReports.UI.PageFooterBand()
    Me.PageHeader = New DevExpress.XtraReports.UI.PageHeaderBand()
    CType(Me.xrTable1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.TableHeader, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.xrTable4, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
    '
    'Detail
    '
    Me.Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.xrTable1})
    Me.Detail.HeightF = 23.0!
    Me.Detail.Name = "Detail"
    Me.Detail.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.Detail.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
    '
    'xrTable1
    '
    Me.xrTable1.BorderColor = System.Drawing.Color.Black
    Me.xrTable1.Borders = CType(((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.xrTable1.Font = New DevExpress.Drawing.DXFont("Tahoma", 9.75!)
    Me.xrTable1.LocationFloat = New DevExpress.Utils.PointFloat(0.1247724!, 0.0!)
    Me.xrTable1.Name = "xrTable1"
    Me.xrTable1.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.xrTable1.Rows.AddRange(New DevExpress.XtraReports.UI.XRTableRow() {Me.XrTableRow4})
    Me.xrTable1.SizeF = New System.Drawing.SizeF(749.0001!, 23.0!)
    Me.xrTable1.StylePriority.UseBorderColor = False
    Me.xrTable1.StylePriority.UseBorders = False
    Me.xrTable1.StylePriority.UseFont = False
    Me.xrTable1.StylePriority.UsePadding = False
    '
    'XrTableRow4
    '
    Me.XrTableRow4.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.XrTableRow4.Cells.AddRange(New DevExpress.XtraReports.UI.XRTableCell() {Me.lblFileNameValue, Me.lblRetentionValue, Me.lblDateRangeValue, Me.lblVolumeValue})
    Me.XrTableRow4.Name = "XrTableRow4"
    Me.XrTableRow4.StylePriority.UseBorders = False
    Me.XrTableRow4.Weight = 1.0R
    '
    'lblFileNameValue
    '
    Me.lblFileNameValue.Borders = CType(((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblFileNameValue.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
    Me.lblFileNameValue.Name = "lblFileNameValue"
    Me.lblFileNameValue.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblFileNameValue.StylePriority.UseBorders = False
    Me.lblFileNameValue.StylePriority.UseFont = False
    Me.lblFileNameValue.StylePriority.UseTextAlignment = False
    Me.lblFileNameValue.Text = "lblFileNameValue"
    Me.lblFileNameValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    Me.lblFileNameValue.Weight = 0.5663520949309226R
    '
    'lblRetentionValue
    '
    Me.lblRetentionValue.Borders = CType(((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblRetentionValue.BorderWidth = 1.0!
    Me.lblRetentionValue.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
    Me.lblRetentionValue.Name = "lblRetentionValue"
    Me.lblRetentionValue.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblRetentionValue.StylePriority.UseBorders = False
    Me.lblRetentionValue.StylePriority.UseBorderWidth = False
    Me.lblRetentionValue.StylePriority.UseFont = False
    Me.lblRetentionValue.StylePriority.UsePadding = False
    Me.lblRetentionValue.StylePriority.UseTextAlignment = False
    Me.lblRetentionValue.Text = "lblRetentionValue"
    Me.lblRetentionValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    Me.lblRetentionValue.Weight = 0.16011643323953972R
    '
    'lblDateRangeValue
    '
    Me.lblDateRangeValue.Borders = CType(((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblDateRangeValue.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
    Me.lblDateRangeValue.Name = "lblDateRangeValue"
    Me.lblDateRangeValue.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblDateRangeValue.StylePriority.UseBorders = False
    Me.lblDateRangeValue.StylePriority.UseFont = False
    Me.lblDateRangeValue.StylePriority.UseTextAlignment = False
    Me.lblDateRangeValue.Text = "lblDateRangeValue"
    Me.lblDateRangeValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblDateRangeValue.Weight = 0.1836461590109674R
    '
    'lblVolumeValue
    '
    Me.lblVolumeValue.Borders = CType(((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblVolumeValue.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!)
    Me.lblVolumeValue.Name = "lblVolumeValue"
    Me.lblVolumeValue.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblVolumeValue.StylePriority.UseBorders = False
    Me.lblVolumeValue.StylePriority.UseFont = False
    Me.lblVolumeValue.StylePriority.UseTextAlignment = False
    Me.lblVolumeValue.Text = "lblVolumeValue"
    Me.lblVolumeValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblVolumeValue.Weight = 0.10319749952954663R
    '
    'TopMargin
    '
    Me.TopMargin.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.lblBatchNoValue, Me.lblBatchNo, Me.PageInfoCurrDate, Me.lblAddress, Me.XrLabel1, Me.TableHeader})
    Me.TopMargin.HeightF = 187.0!
    Me.TopMargin.Name = "TopMargin"
    Me.TopMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.TopMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
    '
    'lblBatchNoValue
    '
    Me.lblBatchNoValue.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!)
    Me.lblBatchNoValue.LocationFloat = New DevExpress.Utils.PointFloat(666.7083!, 29.0!)
    Me.lblBatchNoValue.Name = "lblBatchNoValue"
    Me.lblBatchNoValue.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblBatchNoValue.SizeF = New System.Drawing.SizeF(72.29175!, 23.0!)
    Me.lblBatchNoValue.StylePriority.UseFont = False
    Me.lblBatchNoValue.StylePriority.UseTextAlignment = False
    Me.lblBatchNoValue.Text = "lblBatchNoValue"
    Me.lblBatchNoValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    '
    'lblBatchNo
    '
    Me.lblBatchNo.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblBatchNo.LocationFloat = New DevExpress.Utils.PointFloat(602.2082!, 29.0!)
    Me.lblBatchNo.Name = "lblBatchNo"
    Me.lblBatchNo.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblBatchNo.SizeF = New System.Drawing.SizeF(62.49994!, 22.81248!)
    Me.lblBatchNo.StylePriority.UseFont = False
    Me.lblBatchNo.StylePriority.UseTextAlignment = False
    Me.lblBatchNo.Text = "Batch No:"
    Me.lblBatchNo.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    '
    'PageInfoCurrDate
    '
    Me.PageInfoCurrDate.Format = "{0:h:mm tt MM-dd-yy }"
    Me.PageInfoCurrDate.LocationFloat = New DevExpress.Utils.PointFloat(602.2081!, 58.29169!)
    Me.PageInfoCurrDate.Name = "PageInfoCurrDate"
    Me.PageInfoCurrDate.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.PageInfoCurrDate.PageInfo = DevExpress.XtraPrinting.PageInfo.DateTime
    Me.PageInfoCurrDate.SizeF = New System.Drawing.SizeF(136.7919!, 22.99998!)
    Me.PageInfoCurrDate.StylePriority.UseTextAlignment = False
    Me.PageInfoCurrDate.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    '
    'lblAddress
    '
    Me.lblAddress.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblAddress.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 58.29169!)
    Me.lblAddress.Name = "lblAddress"
    Me.lblAddress.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblAddress.SizeF = New System.Drawing.SizeF(591.0417!, 23.0!)
    Me.lblAddress.StylePriority.UseFont = False
    Me.lblAddress.StylePriority.UseTextAlignment = False
    Me.lblAddress.Text = "Records Office, Jane Sample, Example County 100 Main Street, Anytown."
    Me.lblAddress.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    '
    'XrLabel1
    '
    Me.XrLabel1.Font = New DevExpress.Drawing.DXFont("Times New Roman", 16.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.XrLabel1.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 20.0!)
    Me.XrLabel1.Name = "XrLabel1"
    Me.XrLabel1.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel1.SizeF = New System.Drawing.SizeF(749.0!, 24.04167!)
    Me.XrLabel1.StylePriority.UseFont = False
    Me.XrLabel1.StylePriority.UseTextAlignment = False
    Me.XrLabel1.Text = "Records Disposition Schedule"
    Me.XrLabel1.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    '
    'TableHeader
    '
    Me.TableHeader.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.TableHeader.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 96.2917!)
    Me.TableHeader.Name = "TableHeader"
    Me.TableHeader.Rows.AddRange(New DevExpress.XtraReports.UI.XRTableRow() {Me.XrTableRow1, Me.XrTableRow2, Me.XrTableRow3})
    Me.TableHeader.SizeF = New System.Drawing.SizeF(749.0001!, 82.0!)
    Me.TableHeader.StylePriority.UseBorders = False
    '
    'XrTableRow1
    '
    Me.XrTableRow1.Cells.AddRange(New DevExpress.XtraReports.UI.XRTableCell() {Me.lblNotice})
    Me.XrTableRow1.Name = "XrTableRow1"
    Me.XrTableRow1.Weight = 1.3631276414924876R
    '
    'lblNotice
    '
    Me.lblNotice.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblNotice.Name = "lblNotice"
    Me.lblNotice.StylePriority.UseFont = False
    Me.lblNotice.StylePriority.UseTextAlignment = False
    Me.lblNotice.Text = "Notice Of Intention: The scheduled records series are to be disposed of in the manner indicated."
    Me.lblNotice.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblNotice.Weight = 2.941368534600536R
    '
    'XrTableRow2
    '
    Me.XrTableRow2.Borders = DevExpress.XtraPrinting.BorderSide.Top
    Me.XrTableRow2.Cells.AddRange(New DevExpress.XtraReports.UI.XRTableCell() {Me.lblRecordType, Me.lblRecordTypeValue})
    Me.XrTableRow2.Name = "XrTableRow2"
    Me.XrTableRow2.StylePriority.UseBorders = False
    Me.XrTableRow2.Weight = 1.3631276414924876R
    '
    'lblRecordType
    '
    Me.lblRecordType.Borders = DevExpress.XtraPrinting.BorderSide.Top
    Me.lblRecordType.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblRecordType.Name = "lblRecordType"
    Me.lblRecordType.StylePriority.UseBorders = False
    Me.lblRecordType.StylePriority.UseFont = False
    Me.lblRecordType.StylePriority.UseTextAlignment = False
    Me.lblRecordType.Text = "Disposition Method:"
    Me.lblRecordType.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    Me.lblRecordType.Weight = 0.48798259557211227R
    '
    'lblRecordTypeValue
    '
    Me.lblRecordTypeValue.Borders = DevExpress.XtraPrinting.BorderSide.None
    Me.lblRecordTypeValue.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Italic)
    Me.lblRecordTypeValue.Name = "lblRecordTypeValue"
    Me.lblRecordTypeValue.StylePriority.UseBorders = False
    Me.lblRecordTypeValue.StylePriority.UseFont = False
    Me.lblRecordTypeValue.StylePriority.UseTextAlignment = False
    Me.lblRecordTypeValue.Text = "____________________________"
    Me.lblRecordTypeValue.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
    Me.lblRecordTypeValue.Weight = 2.453385939028424R
    '
    'XrTableRow3
    '
    Me.XrTableRow3.Cells.AddRange(New DevExpress.XtraReports.UI.XRTableCell() {Me.lblRecordList})
    Me.XrTableRow3.Name = "XrTableRow3"
    Me.XrTableRow3.Weight = 1.2657614412831084R
    '
    'lblRecordList
    '
    Me.lblRecordList.Borders = DevExpress.XtraPrinting.BorderSide.None
    Me.lblRecordList.Font = New DevExpress.Drawing.DXFont("Times New Roman", 12.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblRecordList.Name = "lblRecordList"
    Me.lblRecordList.StylePriority.UseBorders = False
    Me.lblRecordList.StylePriority.UseFont = False
    Me.lblRecordList.StylePriority.UseTextAlignment = False
    Me.lblRecordList.Text = "List of Record Series"
    Me.lblRecordList.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblRecordList.Weight = 2.941368534600536R
    '
    'xrTable4
    '
    Me.xrTable4.BackColor = System.Drawing.Color.Transparent
    Me.xrTable4.Borders = DevExpress.XtraPrinting.BorderSide.None
    Me.xrTable4.DataBindings.AddRange(New DevExpress.XtraReports.UI.XRBinding() {New DevExpress.XtraReports.UI.XRBinding("Bookmark", Nothing, "Suppliers.SuppliersProducts.ProductName")})
    Me.xrTable4.Font = New DevExpress.Drawing.DXFont("Times New Roman", 12.0!)
    Me.xrTable4.KeepTogether = True
    Me.xrTable4.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 1.999982!)
    Me.xrTable4.Name = "xrTable4"
    Me.xrTable4.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.xrTable4.Rows.AddRange(New DevExpress.XtraReports.UI.XRTableRow() {Me.xrTableRow14})
    Me.xrTable4.SizeF = New System.Drawing.SizeF(749.0!, 32.0!)
    Me.xrTable4.StylePriority.UseBorders = False
    Me.xrTable4.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
    '
    'xrTableRow14
    '
    Me.xrTableRow14.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.xrTableRow14.Cells.AddRange(New DevExpress.XtraReports.UI.XRTableCell() {Me.lblTitle, Me.lblRetention, Me.lblInclusivedates, Me.lblVolume})
    Me.xrTableRow14.Font = New DevExpress.Drawing.DXFont("Verdana", 9.0!, DevExpress.Drawing.DXFontStyle.Italic)
    Me.xrTableRow14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(103, Byte), Integer), CType(CType(196, Byte), Integer))
    Me.xrTableRow14.Name = "xrTableRow14"
    Me.xrTableRow14.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.xrTableRow14.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
    Me.xrTableRow14.Weight = 0.4953121713989451R
    '
    'lblTitle
    '
    Me.lblTitle.BackColor = System.Drawing.Color.Gainsboro
    Me.lblTitle.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblTitle.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblTitle.ForeColor = System.Drawing.Color.Black
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblTitle.StylePriority.UseBackColor = False
    Me.lblTitle.StylePriority.UseBorders = False
    Me.lblTitle.StylePriority.UseFont = False
    Me.lblTitle.StylePriority.UseForeColor = False
    Me.lblTitle.Text = "Schedule / Item-Title"
    Me.lblTitle.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblTitle.Weight = 0.5529706699476907R
    '
    'lblRetention
    '
    Me.lblRetention.BackColor = System.Drawing.Color.Gainsboro
    Me.lblRetention.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblRetention.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblRetention.ForeColor = System.Drawing.Color.Black
    Me.lblRetention.Name = "lblRetention"
    Me.lblRetention.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblRetention.StylePriority.UseBackColor = False
    Me.lblRetention.StylePriority.UseBorders = False
    Me.lblRetention.StylePriority.UseFont = False
    Me.lblRetention.StylePriority.UseForeColor = False
    Me.lblRetention.Text = "Retention"
    Me.lblRetention.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblRetention.Weight = 0.15548114538906044R
    '
    'lblInclusivedates
    '
    Me.lblInclusivedates.BackColor = System.Drawing.Color.Gainsboro
    Me.lblInclusivedates.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblInclusivedates.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblInclusivedates.ForeColor = System.Drawing.Color.Black
    Me.lblInclusivedates.Name = "lblInclusivedates"
    Me.lblInclusivedates.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblInclusivedates.StylePriority.UseBackColor = False
    Me.lblInclusivedates.StylePriority.UseBorders = False
    Me.lblInclusivedates.StylePriority.UseFont = False
    Me.lblInclusivedates.StylePriority.UseForeColor = False
    Me.lblInclusivedates.Text = "Inculsive dates"
    Me.lblInclusivedates.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblInclusivedates.Weight = 0.1798525872403538R
    '
    'lblVolume
    '
    Me.lblVolume.BackColor = System.Drawing.Color.Gainsboro
    Me.lblVolume.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.lblVolume.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.0!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblVolume.ForeColor = System.Drawing.Color.Black
    Me.lblVolume.Name = "lblVolume"
    Me.lblVolume.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblVolume.StylePriority.UseBackColor = False
    Me.lblVolume.StylePriority.UseBorders = False
    Me.lblVolume.StylePriority.UseFont = False
    Me.lblVolume.StylePriority.UseForeColor = False
    Me.lblVolume.StylePriority.UseTextAlignment = False
    Me.lblVolume.Text = "Vol. (cu. ft.)"
    Me.lblVolume.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    Me.lblVolume.Weight = 0.10106579057411859R
    '
    'BottomMargin
    '
    Me.BottomMargin.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabel5, Me.XrLabel4, Me.XrLabel3, Me.lblReportGen, Me.XrLabel2, Me.XrPageInfo1})
    Me.BottomMargin.HeightF = 48.04166!
    Me.BottomMargin.Name = "BottomMargin"
    Me.BottomMargin.Padding = New DevExpress.XtraPrinting.PaddingInfo(0, 0, 0, 0, 100.0!)
    Me.BottomMargin.TextAlignment = DevExpress.XtraPrinting.TextAlignment.TopLeft
    '
    'XrLabel5
    '
    Me.XrLabel5.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.25!, DevExpress.Drawing.DXFontStyle.Italic, DevExpress.Drawing.DXGraphicsUnit.Point, New DevExpress.Drawing.DXFontAdditionalProperty() {New DevExpress.Drawing.DXFontAdditionalProperty("GdiCharSet", CType(0, Byte))})
    Me.XrLabel5.ForeColor = System.Drawing.Color.Gray
    Me.XrLabel5.LocationFloat = New DevExpress.Utils.PointFloat(165.0!, 4.999924!)
    Me.XrLabel5.Name = "XrLabel5"
    Me.XrLabel5.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel5.SizeF = New System.Drawing.SizeF(166.0113!, 23.0!)
    Me.XrLabel5.StylePriority.UseFont = False
    Me.XrLabel5.StylePriority.UseForeColor = False
    Me.XrLabel5.Text = "Document Management."
    '
    'XrLabel4
    '
    Me.XrLabel4.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.25!, DevExpress.Drawing.DXFontStyle.Bold Or DevExpress.Drawing.DXFontStyle.Italic, DevExpress.Drawing.DXGraphicsUnit.Point, New DevExpress.Drawing.DXFontAdditionalProperty() {New DevExpress.Drawing.DXFontAdditionalProperty("GdiCharSet", CType(0, Byte))})
    Me.XrLabel4.ForeColor = System.Drawing.Color.Black
    Me.XrLabel4.LocationFloat = New DevExpress.Utils.PointFloat(124.0!, 4.999924!)
    Me.XrLabel4.Name = "XrLabel4"
    Me.XrLabel4.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel4.SizeF = New System.Drawing.SizeF(46.21961!, 23.0!)
    Me.XrLabel4.StylePriority.UseFont = False
    Me.XrLabel4.StylePriority.UseForeColor = False
    Me.XrLabel4.Text = "VAULT"
    '
    'XrLabel3
    '
    Me.XrLabel3.BorderColor = System.Drawing.Color.Empty
    Me.XrLabel3.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.25!, DevExpress.Drawing.DXFontStyle.Bold Or DevExpress.Drawing.DXFontStyle.Italic, DevExpress.Drawing.DXGraphicsUnit.Point, New DevExpress.Drawing.DXFontAdditionalProperty() {New DevExpress.Drawing.DXFontAdditionalProperty("GdiCharSet", CType(0, Byte))})
    Me.XrLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.XrLabel3.LocationFloat = New DevExpress.Utils.PointFloat(92.05297!, 4.999987!)
    Me.XrLabel3.Name = "XrLabel3"
    Me.XrLabel3.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel3.SizeF = New System.Drawing.SizeF(38.0!, 23.0!)
    Me.XrLabel3.StylePriority.UseBorderColor = False
    Me.XrLabel3.StylePriority.UseFont = False
    Me.XrLabel3.StylePriority.UseForeColor = False
    Me.XrLabel3.Text = "DOCS"
    '
    'lblReportGen
    '
    Me.lblReportGen.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.25!, DevExpress.Drawing.DXFontStyle.Italic, DevExpress.Drawing.DXGraphicsUnit.Point, New DevExpress.Drawing.DXFontAdditionalProperty() {New DevExpress.Drawing.DXFontAdditionalProperty("GdiCharSet", CType(0, Byte))})
    Me.lblReportGen.ForeColor = System.Drawing.Color.Gray
    Me.lblReportGen.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 4.999924!)
    Me.lblReportGen.Name = "lblReportGen"
    Me.lblReportGen.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblReportGen.SizeF = New System.Drawing.SizeF(79.55296!, 23.0!)
    Me.lblReportGen.StylePriority.UseFont = False
    Me.lblReportGen.StylePriority.UseForeColor = False
    Me.lblReportGen.Text = "Generated by:"
    '
    'XrLabel2
    '
    Me.XrLabel2.Font = New DevExpress.Drawing.DXFont("Tahoma", 8.25!, DevExpress.Drawing.DXFontStyle.Italic, DevExpress.Drawing.DXGraphicsUnit.Point, New DevExpress.Drawing.DXFontAdditionalProperty() {New DevExpress.Drawing.DXFontAdditionalProperty("GdiCharSet", CType(0, Byte))})
    Me.XrLabel2.ForeColor = System.Drawing.Color.Gray
    Me.XrLabel2.LocationFloat = New DevExpress.Utils.PointFloat(586.5832!, 4.999987!)
    Me.XrLabel2.Name = "XrLabel2"
    Me.XrLabel2.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel2.SizeF = New System.Drawing.SizeF(162.4169!, 23.0!)
    Me.XrLabel2.StylePriority.UseFont = False
    Me.XrLabel2.StylePriority.UseForeColor = False
    Me.XrLabel2.Text = "Records Disposition Schedule"
    '
    'XrPageInfo1
    '
    Me.XrPageInfo1.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 4.999987!)
    Me.XrPageInfo1.Name = "XrPageInfo1"
    Me.XrPageInfo1.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrPageInfo1.SizeF = New System.Drawing.SizeF(749.0!, 22.99997!)
    Me.XrPageInfo1.StylePriority.UseTextAlignment = False
    Me.XrPageInfo1.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    '
    'ReportFooter
    '
    Me.ReportFooter.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabel15, Me.XrLabel14, Me.XrLine5, Me.XrLabel13, Me.XrLabel12, Me.XrLabel9, Me.XrLabel11, Me.XrLine4, Me.XrLabel10, Me.lblVolumeReportSum, Me.lblTotalVolume, Me.XrPanel1})
    Me.ReportFooter.HeightF = 291.6667!
    Me.ReportFooter.Name = "ReportFooter"
    Me.ReportFooter.PageBreak = DevExpress.XtraReports.UI.PageBreak.BeforeBandExceptFirstEntry
    '
    'XrLabel15
    '
    Me.XrLabel15.LocationFloat = New DevExpress.Utils.PointFloat(211.3333!, 167.0!)
    Me.XrLabel15.Name = "XrLabel15"
    Me.XrLabel15.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel15.SizeF = New System.Drawing.SizeF(527.6666!, 23.0!)
    Me.XrLabel15.Text = "  The above listed records have been disposed of in the manner indicated."
    '
    'XrLabel14
    '
    Me.XrLabel14.LocationFloat = New DevExpress.Utils.PointFloat(12.49995!, 260.8333!)
    Me.XrLabel14.Name = "XrLabel14"
    Me.XrLabel14.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel14.SizeF = New System.Drawing.SizeF(726.5!, 20.83334!)
    Me.XrLabel14.Text = "                   Witness Signature                                      Name and Title                                               Date"
    '
    'XrLine5
    '
    Me.XrLine5.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 254.5!)
    Me.XrLine5.Name = "XrLine5"
    Me.XrLine5.SizeF = New System.Drawing.SizeF(726.5!, 3.000031!)
    '
    'XrLabel13
    '
    Me.XrLabel13.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 209.5!)
    Me.XrLabel13.Name = "XrLabel13"
    Me.XrLabel13.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel13.SizeF = New System.Drawing.SizeF(726.5!, 20.83331!)
    Me.XrLabel13.Text = "                         Signature                                                    Name and Title                                             Date"
    '
    'XrLabel12
    '
    Me.XrLabel12.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.XrLabel12.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 167.0!)
    Me.XrLabel12.Name = "XrLabel12"
    Me.XrLabel12.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel12.SizeF = New System.Drawing.SizeF(198.8333!, 23.0!)
    Me.XrLabel12.StylePriority.UseFont = False
    Me.XrLabel12.Text = "Action Date Disposal Certificate: "
    '
    'XrLabel9
    '
    Me.XrLabel9.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 54.5!)
    Me.XrLabel9.Name = "XrLabel9"
    Me.XrLabel9.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel9.SizeF = New System.Drawing.SizeF(726.5!, 48.0!)
    Me.XrLabel9.Text = resources.GetString("XrLabel9.Text")
    '
    'XrLabel11
    '
    Me.XrLabel11.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 120.0!)
    Me.XrLabel11.Name = "XrLabel11"
    Me.XrLabel11.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel11.SizeF = New System.Drawing.SizeF(726.5!, 23.95834!)
    Me.XrLabel11.Text = "                                Signature                                               Date                                           Signature                                  Date"
    '
    'XrLine4
    '
    Me.XrLine4.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 204.5!)
    Me.XrLine4.Name = "XrLine4"
    Me.XrLine4.SizeF = New System.Drawing.SizeF(726.5!, 4.999985!)
    '
    'XrLabel10
    '
    Me.XrLabel10.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.XrLabel10.LocationFloat = New DevExpress.Utils.PointFloat(12.5!, 104.5!)
    Me.XrLabel10.Name = "XrLabel10"
    Me.XrLabel10.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.XrLabel10.SizeF = New System.Drawing.SizeF(726.5!, 23.0!)
    Me.XrLabel10.StylePriority.UseFont = False
    Me.XrLabel10.Text = "Submitted___________________________________________  Approval_____________________________________________"
    '
    'lblVolumeReportSum
    '
    Me.lblVolumeReportSum.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblVolumeReportSum.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.lblVolumeReportSum.LocationFloat = New DevExpress.Utils.PointFloat(678.3332!, 0.0!)
    Me.lblVolumeReportSum.Name = "lblVolumeReportSum"
    Me.lblVolumeReportSum.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblVolumeReportSum.SizeF = New System.Drawing.SizeF(67.66681!, 23.0!)
    Me.lblVolumeReportSum.StylePriority.UseFont = False
    Me.lblVolumeReportSum.StylePriority.UseForeColor = False
    Me.lblVolumeReportSum.StylePriority.UseTextAlignment = False
    Me.lblVolumeReportSum.Text = "lblVolumeSum"
    Me.lblVolumeReportSum.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    '
    'lblTotalVolume
    '
    Me.lblTotalVolume.Font = New DevExpress.Drawing.DXFont("Times New Roman", 9.75!, DevExpress.Drawing.DXFontStyle.Bold)
    Me.lblTotalVolume.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.lblTotalVolume.LocationFloat = New DevExpress.Utils.PointFloat(568.8334!, 0.0!)
    Me.lblTotalVolume.Name = "lblTotalVolume"
    Me.lblTotalVolume.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
    Me.lblTotalVolume.SizeF = New System.Drawing.SizeF(109.4998!, 23.0!)
    Me.lblTotalVolume.StylePriority.UseFont = False
    Me.lblTotalVolume.StylePriority.UseForeColor = False
    Me.lblTotalVolume.StylePriority.UseTextAlignment = False
    Me.lblTotalVolume.Text = "Total Cubic Feet:"
    Me.lblTotalVolume.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleCenter
    '
    'XrPanel1
    '
    Me.XrPanel1.Borders = CType((((DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top) _
            Or DevExpress.XtraPrinting.BorderSide.Right) _
            Or DevExpress.XtraPrinting.BorderSide.Bottom), DevExpress.XtraPrinting.BorderSide)
    Me.XrPanel1.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 40.95834!)
    Me.XrPanel1.Name = "XrPanel1"
    Me.XrPanel1.SizeF = New System.Drawing.SizeF(749.1249!, 250.7083!)
    Me.XrPanel1.StylePriority.UseBorders = False
    '
    'PageFooter
    '
    Me.PageFooter.HeightF = 8.333333!
    Me.PageFooter.Name = "PageFooter"
    '
    'PageHeader
    '
    Me.PageHeader.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.xrTable4})
    Me.PageHeader.HeightF = 33.99998!
    Me.PageHeader.Name = "PageHeader"
    '
    'RepRTNDisposedRecord
    '
    Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.Detail, Me.TopMargin, Me.BottomMargin, Me.ReportFooter, Me.PageFooter, Me.PageHeader})
    Me.Margins = New DevExpress.Drawing.DXMargins(50.0!, 51.0!, 187.0!, 48.0!)
    Me.Version = "14.2"
    CType(Me.xrTable1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.TableHeader, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.xrTable4, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

  End Sub
  Friend WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
  Friend WithEvents TopMargin As DevExpress.XtraReports.UI.TopMarginBand
  Friend WithEvents BottomMargin As DevExpress.XtraReports.UI.BottomMarginBand
  Friend WithEvents PageInfoCurrDate As DevExpress.XtraReports.UI.XRPageInfo
  Friend WithEvents lblAddress As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents lblBatchNoValue As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents lblBatchNo As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel1 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents TableHeader As DevExpress.XtraReports.UI.XRTable
  Friend WithEvents XrTableRow1 As DevExpress.XtraReports.UI.XRTableRow
  Friend WithEvents lblNotice As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents XrTableRow2 As DevExpress.XtraReports.UI.XRTableRow
  Friend WithEvents XrTableRow3 As DevExpress.XtraReports.UI.XRTableRow
  Friend WithEvents lblRecordList As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblRecordTypeValue As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents xrTable4 As DevExpress.XtraReports.UI.XRTable
  Friend WithEvents xrTableRow14 As DevExpress.XtraReports.UI.XRTableRow
  Friend WithEvents lblTitle As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblRetention As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblInclusivedates As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents xrTable1 As DevExpress.XtraReports.UI.XRTable
  Friend WithEvents XrTableRow4 As DevExpress.XtraReports.UI.XRTableRow
  Friend WithEvents lblFileNameValue As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblRetentionValue As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblDateRangeValue As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblVolumeValue As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents lblVolume As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents ReportFooter As DevExpress.XtraReports.UI.ReportFooterBand
  Friend WithEvents lblVolumeReportSum As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents lblTotalVolume As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel15 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel14 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLine5 As DevExpress.XtraReports.UI.XRLine
  Friend WithEvents XrPageInfo1 As DevExpress.XtraReports.UI.XRPageInfo
  Friend WithEvents XrLabel13 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel12 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel9 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel11 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLine4 As DevExpress.XtraReports.UI.XRLine
  Friend WithEvents XrLabel10 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents PageFooter As DevExpress.XtraReports.UI.PageFooterBand
  Friend WithEvents XrLabel2 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents PageHeader As DevExpress.XtraReports.UI.PageHeaderBand
  Friend WithEvents lblRecordType As DevExpress.XtraReports.UI.XRTableCell
  Friend WithEvents XrPanel1 As DevExpress.XtraReports.UI.XRPanel
  Friend WithEvents lblReportGen As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel5 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel4 As DevExpress.XtraReports.UI.XRLabel
  Friend WithEvents XrLabel3 As DevExpress.XtraReports.UI.XRLabel
End Class
