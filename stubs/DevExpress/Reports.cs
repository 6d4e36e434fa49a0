// Stand-in for DevExpress.XtraReports (+ .UI, .Parameters) and DevExpress.Drawing (DXFont, DXMargins)
// of the DevExpress WinForms suite: a plain report renderer. An XtraReport lays its bands out page by
// page (top margin, page header, one detail band per row of its DataSource with the bound texts,
// report footer, page footer, bottom margin) as bricks of a PrintingSystem, which previews, prints
// and exports them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Drawing;
using DevExpress.Utils;
using DevExpress.XtraPrinting;

namespace DevExpress.Drawing
{
    [Flags] public enum DXFontStyle { Regular = 0, Bold = 1, Italic = 2, Underline = 4, Strikeout = 8 }
    public enum DXGraphicsUnit { World, Display, Pixel, Point, Inch, Document, Millimeter }
    public class DXFontAdditionalProperty
    {
        public DXFontAdditionalProperty(string name, object value) { Name = name; Value = value; }
        public string Name { get; }
        public object Value { get; }
    }
    /// <summary>A font description; converts to and from System.Drawing.Font.</summary>
    public class DXFont
    {
        public DXFont(string name, float size) : this(name, size, DXFontStyle.Regular) { }
        public DXFont(string name, float size, DXFontStyle style) : this(name, size, style, DXGraphicsUnit.Point) { }
        public DXFont(string name, float size, DXFontStyle style, DXGraphicsUnit unit) { Name = name; Size = size; Style = style; Unit = unit; }
        public DXFont(string name, float size, DXFontStyle style, DXGraphicsUnit unit, DXFontAdditionalProperty[] additional) : this(name, size, style, unit) { AdditionalProperties = additional; }
        public string Name { get; }
        public float Size { get; }
        public DXFontStyle Style { get; }
        public DXGraphicsUnit Unit { get; }
        public DXFontAdditionalProperty[] AdditionalProperties { get; }
        public bool Bold => (Style & DXFontStyle.Bold) != 0;
        public bool Italic => (Style & DXFontStyle.Italic) != 0;
        public Font ToFont() => new Font(Name, Size, (FontStyle)(int)Style, Unit == DXGraphicsUnit.Pixel ? GraphicsUnit.Pixel : GraphicsUnit.Point);
        public static implicit operator Font(DXFont f) => f?.ToFont();
        public static implicit operator DXFont(Font f) => f == null ? null : new DXFont(f.Name, f.SizeInPoints, (DXFontStyle)(int)f.Style);
    }
    /// <summary>Page margins in report units: left, right, top, bottom.</summary>
    public class DXMargins
    {
        public DXMargins() : this(100, 100, 100, 100) { }
        public DXMargins(float left, float right, float top, float bottom) { Left = left; Right = right; Top = top; Bottom = bottom; }
        public float Left { get; set; }
        public float Right { get; set; }
        public float Top { get; set; }
        public float Bottom { get; set; }
        public static implicit operator System.Drawing.Printing.Margins(DXMargins m) => new System.Drawing.Printing.Margins((int)m.Left, (int)m.Right, (int)m.Top, (int)m.Bottom);
        public static implicit operator DXMargins(System.Drawing.Printing.Margins m) => new DXMargins(m.Left, m.Right, m.Top, m.Bottom);
    }
}

namespace DevExpress.XtraReports
{
    public enum ReportUnit { HundredthsOfAnInch, TenthsOfAMillimeter, Pixels }
}

namespace DevExpress.XtraReports.Parameters
{
    public class Parameter
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public object Value { get; set; }
        public Type Type { get; set; } = typeof(string);
        public bool Visible { get; set; } = true;
    }
    public class ParameterCollection : List<Parameter>
    {
        public Parameter this[string name] => this.FirstOrDefault(p => p.Name == name);
        public void AddRange(Parameter[] ps) => base.AddRange(ps);
    }
}

namespace DevExpress.XtraReports.UI
{
    public enum PageBreak { None, BeforeBand, AfterBand, BeforeBandExceptFirstEntry, AfterBandExceptLastEntry }
    public enum SummaryFunc { Avg, Count, Custom, DCount, Max, Median, Min, Percentage, RecordNumber, Sum, Var, VarP, StdDev, StdDevP, DAvg, DStdDev, DStdDevP, DSum, DVar, DVarP }
    public enum SummaryRunning { None, Group, Page, Report }
    public enum XRColumnSortOrder { None, Ascending, Descending }
    public enum LineDirection { Horizontal, Vertical, Slant, BackSlant }

    public class StylePriority
    {
        public bool UseFont { get; set; } = true;
        public bool UseForeColor { get; set; } = true;
        public bool UseBackColor { get; set; } = true;
        public bool UseBorders { get; set; } = true;
        public bool UseBorderColor { get; set; } = true;
        public bool UseBorderWidth { get; set; } = true;
        public bool UseTextAlignment { get; set; } = true;
        public bool UsePadding { get; set; } = true;
        public bool UseBorderDashStyle { get; set; } = true;
    }

    public class XRBinding
    {
        public XRBinding(string propertyName, object dataSource, string dataMember) : this(propertyName, dataSource, dataMember, "") { }
        public XRBinding(string propertyName, object dataSource, string dataMember, string formatString) { PropertyName = propertyName; DataSource = dataSource; DataMember = dataMember; FormatString = formatString; }
        public string PropertyName { get; }
        public object DataSource { get; }
        public string DataMember { get; }
        public string FormatString { get; set; }
    }
    public class XRBindingCollection : List<XRBinding>
    {
        public XRBinding this[string propertyName] => this.FirstOrDefault(b => b.PropertyName == propertyName);
        public XRBinding Add(string propertyName, object dataSource, string dataMember) { var b = new XRBinding(propertyName, dataSource, dataMember); Add(b); return b; }
        public XRBinding Add(string propertyName, object dataSource, string dataMember, string format) { var b = new XRBinding(propertyName, dataSource, dataMember, format); Add(b); return b; }
        public void AddRange(XRBinding[] bs) => base.AddRange(bs);
    }

    public class XRSummary
    {
        public XRSummary() { }
        public XRSummary(SummaryRunning running, SummaryFunc func, string format) { Running = running; Func = func; FormatString = format; }
        public SummaryFunc Func { get; set; } = SummaryFunc.Sum;
        public SummaryRunning Running { get; set; }
        public string FormatString { get; set; } = "";
        public bool IgnoreNullValues { get; set; }
    }

    public class XRControlCollection : List<XRControl>
    {
        readonly XRControl owner;
        internal XRControlCollection(XRControl o) { owner = o; }
        public new void Add(XRControl c) { c.Parent = owner; base.Add(c); }
        public void AddRange(XRControl[] cs) { foreach (var c in cs) Add(c); }
        public XRControl this[string name] => this.FirstOrDefault(c => c.Name == name);
    }

    /// <summary>A report element: place, size, style (its own or its parent's) and bound text.</summary>
    public class XRControl : Component
    {
        DXFont font; Color? fore, back, border; BorderSide? borders; TextAlignment? align; PaddingInfo? padding;
        public XRControl() { Controls = new XRControlCollection(this); }
        public string Name { get; set; }
        public virtual string Text { get; set; } = "";
        public XRControl Parent { get; internal set; }
        public XRControlCollection Controls { get; }
        public XRBindingCollection DataBindings { get; } = new XRBindingCollection();
        public StylePriority StylePriority { get; } = new StylePriority();
        public DXFont Font { get => font ?? Parent?.Font ?? new DXFont("Times New Roman", 9.75f); set => font = value; }
        public Color ForeColor { get => fore ?? Parent?.ForeColor ?? Color.Black; set => fore = value; }
        public Color BackColor { get => back ?? Parent?.BackColor ?? Color.Transparent; set => back = value; }
        public Color BorderColor { get => border is Color c && !c.IsEmpty ? c : Parent?.BorderColor ?? Color.Black; set => border = value; }
        public BorderSide Borders { get => borders ?? Parent?.Borders ?? BorderSide.None; set => borders = value; }
        public float BorderWidth { get; set; } = 1;
        public TextAlignment TextAlignment { get => align ?? Parent?.TextAlignment ?? TextAlignment.TopLeft; set => align = value; }
        public PaddingInfo Padding { get => padding ?? new PaddingInfo(2, 2, 0, 0); set => padding = value; }
        public PointFloat LocationFloat { get; set; }
        public SizeF SizeF { get; set; } = new SizeF(100, 23);
        public float WidthF { get => SizeF.Width; set => SizeF = new SizeF(value, SizeF.Height); }
        public virtual float HeightF { get => SizeF.Height; set => SizeF = new SizeF(SizeF.Width, value); }
        public float LeftF { get => LocationFloat.X; set => LocationFloat = new PointFloat(value, LocationFloat.Y); }
        public float TopF { get => LocationFloat.Y; set => LocationFloat = new PointFloat(LocationFloat.X, value); }
        public RectangleF BoundsF => new RectangleF(LocationFloat.X, LocationFloat.Y, SizeF.Width, SizeF.Height);
        public bool Visible { get; set; } = true;
        public bool CanGrow { get; set; } = true;
        public bool CanShrink { get; set; }
        public bool WordWrap { get; set; } = true;
        public bool Multiline { get; set; }
        public bool KeepTogether { get; set; }
        public double Weight { get; set; } = 1;
        public object Tag { get; set; }
        public string NullValueText { get; set; } = "";
        public XtraReport Report { get { var c = this; while (c != null && !(c is XtraReportBase)) c = c.Parent; return c as XtraReport; } }
        public event EventHandler BeforePrint;
        internal void RaiseBeforePrint() => BeforePrint?.Invoke(this, EventArgs.Empty);
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class XRLabel : XRControl
    {
        public XRSummary Summary { get; set; } = new XRSummary();
        public string TextFormatString { get; set; }
        public bool AutoWidth { get; set; }
    }
    public class XRTableCell : XRLabel { }
    public class XRTableRow : XRControl
    {
        public XRControlCollection Cells => Controls;
    }
    public class XRTable : XRControl, ISupportInitialize
    {
        public XRControlCollection Rows => Controls;
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
    public class XRLine : XRControl { public int LineWidth { get; set; } = 1; public LineDirection LineDirection { get; set; } }
    public class XRPanel : XRControl { }
    public class XRPageInfo : XRLabel
    {
        public PageInfo PageInfo { get; set; } = PageInfo.NumberOfTotal;
        public string Format { get; set; } = "";
        public int StartPageNumber { get; set; } = 1;
    }
    public class XRPictureBox : XRControl { public Image Image { get; set; } }

    public class GroupField
    {
        public GroupField() { }
        public GroupField(string fieldName) { FieldName = fieldName; }
        public GroupField(string fieldName, XRColumnSortOrder order) { FieldName = fieldName; SortOrder = order; }
        public string FieldName { get; set; }
        public XRColumnSortOrder SortOrder { get; set; } = XRColumnSortOrder.Ascending;
    }

    public class Band : XRControl
    {
        public Band() { SizeF = new SizeF(0, 100); }
        public PageBreak PageBreak { get; set; }
        public bool RepeatEveryPage { get; set; }
    }
    public class DetailBand : Band { }
    public class TopMarginBand : Band { }
    public class BottomMarginBand : Band { }
    public class PageHeaderBand : Band { }
    public class PageFooterBand : Band { }
    public class ReportHeaderBand : Band { }
    public class ReportFooterBand : Band { }
    public class GroupHeaderBand : Band { public List<GroupField> GroupFields { get; } = new List<GroupField>(); }
    public class GroupFooterBand : Band { }
    public class DetailReportBand : Band { }

    public class BandCollection : List<Band>
    {
        readonly XRControl owner;
        internal BandCollection(XRControl o) { owner = o; }
        public new void Add(Band b) { b.Parent = owner; base.Add(b); }
        public void AddRange(Band[] bs) { foreach (var b in bs) Add(b); }
        public Band this[string name] => this.FirstOrDefault(b => b.Name == name);
        public T GetBandByType<T>() where T : Band => this.OfType<T>().FirstOrDefault();
    }

    public class XtraReportBase : Band
    {
        public XtraReportBase() { Bands = new BandCollection(this); }
        public BandCollection Bands { get; }
        public object DataSource { get; set; }
        public string DataMember { get; set; } = "";
    }

    /// <summary>The report: bands bound to DataSource, rendered into a PrintingSystem.</summary>
    public class XtraReport : XtraReportBase, ISupportInitialize
    {
        PrintingSystem ps;
        public XtraReport() { Font = new DXFont("Times New Roman", 9.75f); }
        public DXMargins Margins { get; set; } = new DXMargins(100, 100, 100, 100);
        public System.Drawing.Printing.PaperKind PaperKind { get; set; } = System.Drawing.Printing.PaperKind.Letter;
        public bool Landscape { get; set; }
        public int PageWidth { get => Landscape ? 1100 : 850; set { } }
        public int PageHeight { get => Landscape ? 850 : 1100; set { } }
        public string Version { get; set; }
        public string DisplayName { get; set; }
        public ReportUnit ReportUnit { get; set; }
        public bool RequestParameters { get; set; } = true;
        public Parameters.ParameterCollection Parameters { get; } = new Parameters.ParameterCollection();
        public PrintingSystem PrintingSystem => ps ?? (ps = new PrintingSystem());
        public new void BeginInit() { }
        public new void EndInit() { }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }

        public void CreateDocument() => new ReportRenderer(this, PrintingSystem).Render();
        public void ShowPreview() { CreateDocument(); PrintingSystem.PreviewFormEx.Text = DisplayName ?? Name ?? "Report"; PrintingSystem.PreviewFormEx.Show(); }
        public void ShowPreviewDialog() { CreateDocument(); PrintingSystem.PreviewFormEx.Text = DisplayName ?? Name ?? "Report"; PrintingSystem.PreviewFormEx.ShowDialog(); }
        public void ShowRibbonPreview() => ShowPreview();
        public void ShowRibbonPreviewDialog() => ShowPreviewDialog();
        public void Print() { CreateDocument(); PrintingSystem.Print(); }
        public void Print(string printer) { CreateDocument(); PrintingSystem.Print(printer); }
        public void PrintDialog() { CreateDocument(); PrintingSystem.PrintDlg(); }
        public void ExportToPdf(string path) { CreateDocument(); PrintingSystem.ExportToPdf(path); }
        public void ExportToXls(string path) { CreateDocument(); PrintingSystem.ExportToXls(path); }
        public void ExportToXlsx(string path) { CreateDocument(); PrintingSystem.ExportToXlsx(path); }
        public void ExportToCsv(string path) { CreateDocument(); PrintingSystem.ExportToCsv(path); }
        public void ExportToHtml(string path) { CreateDocument(); PrintingSystem.ExportToHtml(path); }
        public void ExportToText(string path) { CreateDocument(); PrintingSystem.ExportToText(path); }
    }

    /// <summary>Lays a report's bands into pages of bricks.</summary>
    internal class ReportRenderer
    {
        const string PageToken = "\u0001P", TotalToken = "\u0001N";
        readonly XtraReport r;
        readonly PrintingSystem ps;
        readonly List<List<Brick>> pages = new List<List<Brick>>();
        List<Brick> page;
        float y, bottom;
        IList rows;
        PropertyDescriptorCollection props;
        readonly List<object> pageRows = new List<object>(), groupRows = new List<object>();

        public ReportRenderer(XtraReport report, PrintingSystem ps) { r = report; this.ps = ps; }

        T Band<T>() where T : Band => r.Bands.OfType<T>().FirstOrDefault(b => b.Visible);

        public void Render()
        {
            ps.ClearContent();
            ps.PageSettings.Landscape = r.Landscape;
            ps.PageSettings.Margins = new System.Drawing.Printing.Margins(0, 0, 0, 0);
            ps.PageHeaderFooter = null;
            var ds = r.DataSource;
            rows = ds == null ? null : ListBindingHelper.GetList(ds, r.DataMember) as IList;
            props = rows == null ? null : ListBindingHelper.GetListItemProperties(rows);
            var items = rows == null ? new List<object> { null } : rows.Cast<object>().ToList();
            var group = Band<GroupHeaderBand>();
            var fields = group?.GroupFields.Select(g => g.FieldName).ToList() ?? new List<string>();
            if (fields.Count > 0 && rows != null)
                items = items.OrderBy(i => string.Join("\u0002", fields.Select(f => Convert.ToString(Value(i, f))))).ToList();

            NewPage(items.FirstOrDefault());
            if (Band<ReportHeaderBand>() is Band rh) Place(rh, items.FirstOrDefault(), true);
            string lastKey = null;
            foreach (var item in items)
            {
                if (group != null && fields.Count > 0)
                {
                    var key = string.Join("\u0002", fields.Select(f => Convert.ToString(Value(item, f))));
                    if (key != lastKey)
                    {
                        if (lastKey != null && Band<GroupFooterBand>() is Band gf) Place(gf, item, false);
                        groupRows.Clear(); lastKey = key;
                        Place(group, item, lastKey == null);
                    }
                }
                groupRows.Add(item);
                if (Band<DetailBand>() is Band d) { pageRows.Add(item); Place(d, item, false); }
            }
            if (lastKey != null && Band<GroupFooterBand>() is Band gf2) Place(gf2, items.LastOrDefault(), false);
            if (Band<ReportFooterBand>() is Band rf) Place(rf, items.LastOrDefault(), true);
            EndPage(items.LastOrDefault());

            int n = pages.Count;
            for (int i = 0; i < n; i++)
            {
                var p = new Page { Index = i };
                foreach (var b in pages[i])
                {
                    if (b is TextBrick t && t.Text.Contains("\u0001")) t.Text = t.Text.Replace(PageToken, (i + 1).ToString()).Replace(TotalToken, n.ToString());
                    p.Bricks.Add(b);
                }
                ps.Pages.Add(p);
            }
            ps.Changed();
        }

        float Bottom => r.PageHeight - r.Margins.Bottom - (Band<PageFooterBand>()?.HeightF ?? 0);

        void NewPage(object item)
        {
            page = new List<Brick>(); pages.Add(page); pageRows.Clear();
            if (Band<TopMarginBand>() is Band tm) Draw(tm, item, 0, 0);
            y = r.Margins.Top;
            if (Band<PageHeaderBand>() is Band ph) { Draw(ph, item, r.Margins.Left, y); y += ph.HeightF; }
        }
        void EndPage(object item)
        {
            if (Band<PageFooterBand>() is Band pf) Draw(pf, item, r.Margins.Left, Bottom);
            if (Band<BottomMarginBand>() is Band bm) Draw(bm, item, 0, r.PageHeight - r.Margins.Bottom);
        }

        /// <summary>Places a content band at the cursor, starting a new page when it does not fit or asks for one.</summary>
        void Place(Band b, object item, bool first)
        {
            bool breakBefore = b.PageBreak == PageBreak.BeforeBand || b.PageBreak == PageBreak.BeforeBandExceptFirstEntry && !first && !(b is ReportFooterBand);
            if (breakBefore && pageRows.Count > 0 || y + b.HeightF > Bottom && y > r.Margins.Top + (Band<PageHeaderBand>()?.HeightF ?? 0))
            { EndPage(item); NewPage(item); }
            Draw(b, item, r.Margins.Left, y);
            y += b.HeightF;
            if (b.PageBreak == PageBreak.AfterBand) { EndPage(item); NewPage(item); }
        }

        void Draw(Band b, object item, float x, float top)
        {
            b.RaiseBeforePrint();
            foreach (var c in b.Controls) DrawControl(c, item, x, top);
        }

        void DrawControl(XRControl c, object item, float ox, float oy)
        {
            if (!c.Visible) return;
            c.RaiseBeforePrint();
            var rect = new RectangleF(ox + c.LocationFloat.X, oy + c.LocationFloat.Y, c.SizeF.Width, c.SizeF.Height);
            switch (c)
            {
                case XRTable t:
                    {
                        double total = t.Rows.Sum(x => x.Weight); float ry = rect.Top;
                        foreach (var row in t.Rows)
                        {
                            float rh = (float)(rect.Height * row.Weight / Math.Max(0.0001, total));
                            double cw = row.Controls.Sum(x => x.Weight); float cx = rect.Left;
                            foreach (var cell in row.Controls)
                            {
                                float w = (float)(rect.Width * cell.Weight / Math.Max(0.0001, cw));
                                if (cell.Visible) AddText(cell, item, new RectangleF(cx, ry, w, rh));
                                cx += w;
                            }
                            ry += rh;
                        }
                        if (t.Borders != BorderSide.None) page.Add(new Brick { Rect = rect, Sides = t.Borders, BorderColor = t.BorderColor, BorderWidth = t.BorderWidth });
                        break;
                    }
                case XRLine l:
                    page.Add(new Brick { Rect = new RectangleF(rect.Left, rect.Top + rect.Height / 2, rect.Width, 0), Sides = BorderSide.Top, BorderColor = l.ForeColor, BorderWidth = l.LineWidth });
                    break;
                case XRPanel p:
                    page.Add(new Brick { Rect = rect, Sides = p.Borders, BorderColor = p.BorderColor, BackColor = p.BackColor, BorderWidth = p.BorderWidth });
                    foreach (var child in p.Controls) DrawControl(child, item, rect.Left, rect.Top);
                    break;
                case XRPictureBox pb:
                    page.Add(new ImageBrick { Rect = rect, Image = pb.Image, Sides = pb.Borders, BorderColor = pb.BorderColor });
                    break;
                default:
                    AddText(c, item, rect);
                    foreach (var child in c.Controls) DrawControl(child, item, rect.Left, rect.Top);
                    break;
            }
        }

        void AddText(XRControl c, object item, RectangleF rect)
        {
            page.Add(new TextBrick
            {
                Text = TextOf(c, item), Rect = rect, Font = c.Font, ForeColor = c.ForeColor, BackColor = c.BackColor,
                Sides = c.Borders, BorderColor = c.BorderColor, BorderWidth = c.BorderWidth, Padding = c.Padding,
                StringFormat = Format(c.TextAlignment, c.WordWrap)
            });
        }

        static BrickStringFormat Format(TextAlignment a, bool wrap)
        {
            int v = (int)a;
            var h = (v & (2 | 32 | 512)) != 0 ? StringAlignment.Center : (v & (4 | 64 | 1024)) != 0 ? StringAlignment.Far : StringAlignment.Near;
            var l = (v & (16 | 32 | 64 | 4096)) != 0 ? StringAlignment.Center : (v & (256 | 512 | 1024 | 8192)) != 0 ? StringAlignment.Far : StringAlignment.Near;
            var f = new BrickStringFormat(h, l);
            if (!wrap) f.Value.FormatFlags |= StringFormatFlags.NoWrap;
            return f;
        }

        /// <summary>The text of a control: page info, a summary over its rows, its bound value, or its own text.</summary>
        string TextOf(XRControl c, object item)
        {
            if (c is XRPageInfo pi)
            {
                switch (pi.PageInfo)
                {
                    case PageInfo.DateTime: return Fmt(pi.Format, DateTime.Now);
                    case PageInfo.PageNumber: return Fmt(pi.Format, PageToken);
                    case PageInfo.Total: return Fmt(pi.Format, TotalToken);
                    case PageInfo.UserName: return Fmt(pi.Format, Environment.UserName);
                    case PageInfo.NumberOfTotal: case PageInfo.PageNumberOfTotal:
                        return string.IsNullOrEmpty(pi.Format) ? PageToken + " / " + TotalToken : string.Format(pi.Format.Replace("{0}", PageToken).Replace("{1}", TotalToken));
                    default: return pi.Text;
                }
            }
            var bind = c.DataBindings["Text"];
            if (bind == null) return c.Text ?? "";
            var field = Field(bind.DataMember);
            if (c is XRLabel lbl && lbl.Summary.Running != SummaryRunning.None)
            {
                var src = lbl.Summary.Running == SummaryRunning.Group ? groupRows : lbl.Summary.Running == SummaryRunning.Page ? pageRows : (rows?.Cast<object>().ToList() ?? new List<object>());
                var vals = src.Select(i => Value(i, field)).Where(v => v != null && !(v is DBNull)).ToList();
                var nums = vals.Select(v => double.TryParse(Convert.ToString(v), NumberStyles.Any, CultureInfo.CurrentCulture, out var d) ? d : 0).ToList();
                object res;
                switch (lbl.Summary.Func)
                {
                    case SummaryFunc.Count: res = vals.Count; break;
                    case SummaryFunc.Avg: res = nums.Count == 0 ? 0 : nums.Average(); break;
                    case SummaryFunc.Max: res = nums.Count == 0 ? 0 : nums.Max(); break;
                    case SummaryFunc.Min: res = nums.Count == 0 ? 0 : nums.Min(); break;
                    default: res = nums.Sum(); break;
                }
                return Fmt(lbl.Summary.FormatString, res);
            }
            var val = Value(item, field);
            return val == null || val is DBNull ? c.NullValueText ?? "" : Fmt(bind.FormatString, val);
        }
        static string Fmt(string format, object v)
        {
            if (string.IsNullOrEmpty(format)) return Convert.ToString(v);
            try { return string.Format(format.Contains("{") ? format : "{0:" + format + "}", v); } catch (FormatException) { return Convert.ToString(v); }
        }
        string Field(string member)
        {
            if (string.IsNullOrEmpty(member)) return member;
            if (props?.Find(member, true) != null) return member;
            int i = member.LastIndexOf('.');
            return i >= 0 ? member.Substring(i + 1) : member;
        }
        object Value(object item, string field)
        {
            if (item == null || string.IsNullOrEmpty(field)) return null;
            if (item is DataRowView drv) return drv.Row.Table.Columns.Contains(field) ? drv[field] : null;
            return (props?.Find(field, true) ?? TypeDescriptor.GetProperties(item).Find(field, true))?.GetValue(item);
        }
    }
}
