// Stand-in for DevExpress.XtraPrinting (+ .Preview, XtraPrintingLinks) of the DevExpress WinForms
// suite: a printing system holds a document of pages of text bricks (laid out from a grid, from
// BrickGraphics calls or from a report), shows it in a preview form (pages drawn with
// System.Drawing), prints it through System.Drawing.Printing and exports it (PrintingExport.cs).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraPrinting.Preview;

namespace DevExpress.XtraPrinting
{
    [Flags] public enum BorderSide { None = 0, Left = 1, Top = 2, Right = 4, Bottom = 8, All = 15 }
    public enum BrickAlignment { None, Near, Center, Far }
    public enum TextAlignment
    {
        TopLeft = 1, TopCenter = 2, TopRight = 4, MiddleLeft = 16, MiddleCenter = 32, MiddleRight = 64,
        BottomLeft = 256, BottomCenter = 512, BottomRight = 1024, TopJustify = 2048, MiddleJustify = 4096, BottomJustify = 8192
    }
    public enum PageInfo { None, PageNumber, PageNumberOfTotal, RomLowNumber, RomHiNumber, DateTime, UserName, Total, NumberOfTotal }
    public enum PrintingSystemCommand
    {
        None, Find, Open, Save, Print, PrintDirect, PageSetup, EditPageHF, Scale, HandTool, Magnifier, ZoomOut, ZoomIn, Zoom,
        ViewWholePage, ShowFirstPage, ShowPrevPage, ShowNextPage, ShowLastPage, MultiplePages, FillBackground, Watermark,
        ExportFile, SendFile, ClosePreview, Customize, DocumentMap, Parameters, ExportPdf, ExportHtm, ExportMht, ExportRtf,
        ExportXls, ExportXlsx, ExportCsv, ExportTxt, ExportGraphic, SendPdf, SendXls, SendCsv
    }
    public enum CommandVisibility { None = 0, Toolbar = 1, Menu = 2, All = 3 }
    public enum ActionAfterExport { AskUser, Open, None }
    public enum BrickModifier { None = 0, Detail = 1, DetailHeader = 2, DetailFooter = 4, ReportHeader = 8, ReportFooter = 16, MarginalHeader = 32, MarginalFooter = 64, InnerPageHeader = 128, InnerPageFooter = 256 }
    public enum TextExportMode { Value, Text }

    public struct PaddingInfo
    {
        public PaddingInfo(int left, int right, int top, int bottom, float dpi) { Left = left; Right = right; Top = top; Bottom = bottom; Dpi = dpi; }
        public PaddingInfo(int left, int right, int top, int bottom) : this(left, right, top, bottom, 100f) { }
        public PaddingInfo(int all) : this(all, all, all, all, 100f) { }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public int Bottom { get; set; }
        public float Dpi { get; set; }
        public int All { get => Left; set { Left = Right = Top = Bottom = value; } }
    }

    public class BrickStringFormat
    {
        public BrickStringFormat(StringAlignment alignment, StringAlignment lineAlignment) { Value = new StringFormat { Alignment = alignment, LineAlignment = lineAlignment, Trimming = StringTrimming.EllipsisCharacter }; }
        public BrickStringFormat(StringAlignment alignment) : this(alignment, StringAlignment.Near) { }
        public BrickStringFormat(StringFormat format) { Value = (StringFormat)format.Clone(); }
        public StringFormat Value { get; }
        public StringAlignment Alignment => Value.Alignment;
        public StringAlignment LineAlignment => Value.LineAlignment;
        public BrickStringFormat ChangeAlignment(StringAlignment a) => new BrickStringFormat(a, Value.LineAlignment);
        public BrickStringFormat ChangeLineAlignment(StringAlignment a) => new BrickStringFormat(Value.Alignment, a);
    }

    /// <summary>One laid-out element of a page: text (or an image) in a rectangle, with colours and borders.</summary>
    public class Brick
    {
        public RectangleF Rect { get; set; }
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BorderColor { get; set; } = Color.Black;
        public BorderSide Sides { get; set; }
        public float BorderWidth { get; set; } = 1;
        public bool SeparableHorz { get; set; }
        public bool SeparableVert { get; set; }
        public object Value { get; set; }
        public string Url { get; set; }
        internal BrickModifier Modifier;
        internal Brick Clone() => (Brick)MemberwiseClone();
    }
    public class TextBrick : Brick
    {
        public TextBrick() { }
        public TextBrick(BorderSide sides, float borderWidth, Color borderColor, Color backColor, Color foreColor) { Sides = sides; BorderWidth = borderWidth; BorderColor = borderColor; BackColor = backColor; ForeColor = foreColor; }
        public string Text { get; set; } = "";
        public Font Font { get; set; } = new Font("Tahoma", 8.25f);
        public Color ForeColor { get; set; } = Color.Black;
        public BrickStringFormat StringFormat { get; set; } = new BrickStringFormat(StringAlignment.Near, StringAlignment.Center);
        public PaddingInfo Padding { get; set; } = new PaddingInfo(2, 2, 0, 0);
        public TextAlignment HorzAlignment { get; set; }
    }
    public class ImageBrick : Brick { public Image Image { get; set; } public ImageSizeMode SizeMode { get; set; } }
    public enum ImageSizeMode { Normal, StretchImage, AutoSize, CenterImage, ZoomImage, Squeeze }

    /// <summary>A page: bricks in page units (hundredths of an inch).</summary>
    public class Page { public List<Brick> Bricks { get; } = new List<Brick>(); public int Index { get; internal set; } }

    /// <summary>Draws bricks onto the document of a printing system (between Begin and End).</summary>
    public class BrickGraphics
    {
        readonly PrintingSystem ps;
        internal readonly List<Brick> Bricks = new List<Brick>();
        internal BrickGraphics(PrintingSystem ps) { this.ps = ps; }
        public SizeF ClientPageSize { get { var s = ps.PageSettings.ContentSize; return new SizeF(s.Width, s.Height); } }
        public BrickStringFormat StringFormat { get; set; } = new BrickStringFormat(StringAlignment.Near, StringAlignment.Center);
        public Color BorderColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public Color ForeColor { get; set; } = Color.Black;
        public float BorderWidth { get; set; } = 1;
        public Font Font { get; set; } = new Font("Tahoma", 8.25f);
        public BrickModifier Modifier { get; set; } = BrickModifier.Detail;
        public GraphicsUnit PageUnit { get; set; } = GraphicsUnit.Document;
        public PrintingSystem PrintingSystem => ps;

        public TextBrick DrawString(string text, Color foreColor, RectangleF rect, BorderSide sides)
        {
            var b = new TextBrick { Text = text ?? "", ForeColor = foreColor, Rect = rect, Sides = sides, BorderColor = BorderColor, BackColor = BackColor, Font = Font, StringFormat = StringFormat, BorderWidth = BorderWidth, Modifier = Modifier };
            Bricks.Add(b);
            return b;
        }
        public TextBrick DrawString(string text, RectangleF rect) => DrawString(text, ForeColor, rect, BorderSide.None);
        public Brick DrawRect(RectangleF rect, BorderSide sides, Color backColor, Color borderColor)
        {
            var b = new Brick { Rect = rect, Sides = sides, BackColor = backColor, BorderColor = borderColor, Modifier = Modifier };
            Bricks.Add(b);
            return b;
        }
        public ImageBrick DrawImage(Image image, RectangleF rect, BorderSide sides, Color backColor)
        {
            var b = new ImageBrick { Image = image, Rect = rect, Sides = sides, BackColor = backColor, BorderColor = BorderColor, Modifier = Modifier };
            Bricks.Add(b);
            return b;
        }
        public ImageBrick DrawImage(Image image, RectangleF rect) => DrawImage(image, rect, BorderSide.None, Color.Transparent);
        public Brick DrawBrick(Brick b, RectangleF rect) { b.Rect = rect; b.Modifier = Modifier; Bricks.Add(b); return b; }
        public Brick DrawBrick(Brick b) { Bricks.Add(b); return b; }
        public void BeginUnionRect() { }
        public void EndUnionRect() { }
        public SizeF MeasureString(string text) { using (var bmp = new Bitmap(1, 1)) using (var g = Graphics.FromImage(bmp)) return g.MeasureString(text, Font); }
        public SizeF MeasureString(string text, int width) { using (var bmp = new Bitmap(1, 1)) using (var g = Graphics.FromImage(bmp)) return g.MeasureString(text, Font, width); }
    }

    public class XtraPageSettings
    {
        public bool Landscape { get; set; }
        public Margins Margins { get; set; } = new Margins(100, 100, 100, 100);
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public Size PageSize => Landscape ? new Size(1100, 850) : new Size(850, 1100);
        public Size ContentSize => new Size(PageSize.Width - Margins.Left - Margins.Right, PageSize.Height - Margins.Top - Margins.Bottom);
        public void Assign(Margins m, PaperKind kind, bool landscape) { Margins = m; PaperKind = kind; Landscape = landscape; }
    }

    public class ExportOptionsBase { }
    public class CsvExportOptions : ExportOptionsBase
    {
        public CsvExportOptions() { }
        public CsvExportOptions(string separator, System.Text.Encoding encoding) { Separator = separator; Encoding = encoding; }
        public string Separator { get; set; } = ",";
        public System.Text.Encoding Encoding { get; set; } = System.Text.Encoding.UTF8;
        public bool QuoteStringsWithSeparators { get; set; } = true;
        public TextExportMode TextExportMode { get; set; } = TextExportMode.Text;
        public bool SkipEmptyRows { get; set; }
        public bool SkipEmptyColumns { get; set; }
    }
    public class TextExportOptions : CsvExportOptions { public TextExportOptions() { Separator = "\t"; } }
    public class PdfExportOptions : ExportOptionsBase { public bool ShowPrintDialogOnOpen { get; set; } public string PageRange { get; set; } }
    public class XlsExportOptions : ExportOptionsBase { public string SheetName { get; set; } = "Sheet"; public bool ShowGridLines { get; set; } public TextExportMode TextExportMode { get; set; } }
    public class XlsxExportOptions : XlsExportOptions { }
    public class HtmlExportOptions : ExportOptionsBase { public string Title { get; set; } }
    public class PrintPreviewExportOptions { public ActionAfterExport ActionAfterExport { get; set; } public bool ShowOptionsBeforeExport { get; set; } = true; public string DefaultDirectory { get; set; } public string DefaultFileName { get; set; } }
    public class ExportOptions
    {
        public PrintPreviewExportOptions PrintPreview { get; } = new PrintPreviewExportOptions();
        public CsvExportOptions Csv { get; } = new CsvExportOptions();
        public TextExportOptions Text { get; } = new TextExportOptions();
        public PdfExportOptions Pdf { get; } = new PdfExportOptions();
        public XlsExportOptions Xls { get; } = new XlsExportOptions();
        public XlsxExportOptions Xlsx { get; } = new XlsxExportOptions();
        public HtmlExportOptions Html { get; } = new HtmlExportOptions();
    }

    /// <summary>Page header or footer: three texts (left, centre, right) in one font.</summary>
    public class PageArea
    {
        public PageArea() { }
        public PageArea(string[] content, Font font, BrickAlignment lineAlignment) { Content.AddRange(content); Font = font; LineAlignment = lineAlignment; }
        public ContentList Content { get; } = new ContentList();
        public Font Font { get; set; } = new Font("Tahoma", 10f);
        public BrickAlignment LineAlignment { get; set; } = BrickAlignment.Near;
        public class ContentList : List<string> { public void AddRange(string[] items) => base.AddRange(items); }
    }
    public class PageHeaderArea : PageArea { }
    public class PageFooterArea : PageArea { }
    public class PageHeaderFooter
    {
        public PageHeaderFooter() { }
        public PageHeaderFooter(PageHeaderArea header, PageFooterArea footer) { Header = header; Footer = footer; }
        public PageHeaderArea Header { get; } = new PageHeaderArea();
        public PageFooterArea Footer { get; } = new PageFooterArea();
        public bool IncreaseMarginsByContent { get; set; }
    }

    /// <summary>The document: pages of bricks, with the header/footer repeated on each page, and
    /// (for a grid) the table of texts that the data exports write.</summary>
    public class PrintingSystem : Component
    {
        PrintPreviewFormEx form;
        public PrintingSystem() { Graph = new BrickGraphics(this); }
        public PrintingSystem(IContainer container) : this() { container?.Add(this); }

        public BrickGraphics Graph { get; }
        public List<Page> Pages { get; } = new List<Page>();
        public XtraPageSettings PageSettings { get; } = new XtraPageSettings();
        public ExportOptions ExportOptions { get; } = new ExportOptions();
        public PageHeaderFooter PageHeaderFooter { get; set; }
        public bool ShowPrintStatusDialog { get; set; } = true;
        public bool ShowMarginsWarning { get; set; } = true;
        public string DocumentName { get; set; } = "Document";
        internal GridTable Table;
        internal readonly Dictionary<PrintingSystemCommand, CommandVisibility> Commands = new Dictionary<PrintingSystemCommand, CommandVisibility>();

        public PrintPreviewFormEx PreviewFormEx => form == null || form.IsDisposed ? (form = new PrintPreviewFormEx(this)) : form;
        public PrintPreviewFormEx PreviewForm => PreviewFormEx;
        public void SetCommandVisibility(PrintingSystemCommand command, CommandVisibility visibility) { Commands[command] = visibility; form?.ApplyCommands(); }
        public void SetCommandVisibility(PrintingSystemCommand[] commands, CommandVisibility visibility) { foreach (var c in commands) SetCommandVisibility(c, visibility); }
        public CommandVisibility GetCommandVisibility(PrintingSystemCommand command) => Commands.TryGetValue(command, out var v) ? v : CommandVisibility.All;

        /// <summary>Starts a document drawn through Graph.</summary>
        public void Begin() { ClearContent(); }
        /// <summary>Ends a document drawn through Graph: its bricks are cut into pages.</summary>
        public void End() { Paginate(Graph.Bricks); Graph.Bricks.Clear(); }
        public void ClearContent() { Pages.Clear(); Table = null; Graph.Bricks.Clear(); }
        public event EventHandler AfterChange;
        internal void Changed() => AfterChange?.Invoke(this, EventArgs.Empty);

        /// <summary>Cuts bricks laid out top to bottom (y from 0) into pages of the content height.</summary>
        internal void Paginate(IEnumerable<Brick> bricks)
        {
            int h = PageSettings.ContentSize.Height - HeaderHeight() - FooterHeight();
            if (h < 50) h = 50;
            Page page = null; float offset = 0;
            var head = new List<Brick>();
            foreach (var b in bricks.OrderBy(x => x.Rect.Top))
            {
                if (page == null) { page = new Page { Index = Pages.Count }; Pages.Add(page); }
                // A brick that does not fit below starts the next page (unless it already starts one).
                // Column headers of a table repeat at the top of each page.
                if (b.Rect.Bottom - offset > h && b.Rect.Top - offset > 0 && b.Modifier != BrickModifier.DetailHeader)
                {
                    float hh = head.Count == 0 ? 0 : head.Max(x => x.Rect.Bottom) - head.Min(x => x.Rect.Top);
                    offset = b.Rect.Top - hh; page = new Page { Index = Pages.Count }; Pages.Add(page);
                    float ht = head.Count == 0 ? 0 : head.Min(x => x.Rect.Top);
                    foreach (var x in head) { var c = x.Clone(); var cr = c.Rect; cr.Y = x.Rect.Y - ht; c.Rect = cr; page.Bricks.Add(c); }
                }
                if (b.Modifier == BrickModifier.DetailHeader) head.Add(b.Clone());
                var r = b.Rect; r.Y -= offset; b.Rect = r;
                page.Bricks.Add(b);
            }
            if (Pages.Count == 0) Pages.Add(new Page());
            Changed();
        }
        internal int HeaderHeight() => AreaHeight(PageHeaderFooter?.Header);
        internal int FooterHeight() => AreaHeight(PageHeaderFooter?.Footer);
        /// <summary>A page header or footer band is as tall as its tallest text (all its lines) in its font, and a margin.</summary>
        int AreaHeight(PageArea a)
        {
            if (a == null || a.Content.All(string.IsNullOrEmpty)) return 0;
            using (var bmp = new Bitmap(1, 1)) using (var g = Graphics.FromImage(bmp))
                return (int)Math.Ceiling(a.Content.Max(s => g.MeasureString(PageText(s, 0), a.Font, PageSettings.ContentSize.Width).Height)) * 100 / 96 + 10;
        }

        /// <summary>Draws page <paramref name="index"/> at 1 unit = 1 pixel (hundredths of an inch).</summary>
        public void DrawPage(Graphics g, int index)
        {
            var ps = PageSettings; var m = ps.Margins;
            g.FillRectangle(Brushes.White, 0, 0, ps.PageSize.Width, ps.PageSize.Height);
            float top = m.Top + HeaderHeight();
            var state = g.Save();
            g.TranslateTransform(m.Left, top);
            foreach (var b in Pages[index].Bricks) DrawBrick(g, b);
            g.Restore(state);
            if (PageHeaderFooter != null)
            {
                DrawArea(g, PageHeaderFooter.Header, new RectangleF(m.Left, m.Top, ps.ContentSize.Width, HeaderHeight()), index);
                DrawArea(g, PageHeaderFooter.Footer, new RectangleF(m.Left, ps.PageSize.Height - m.Bottom - FooterHeight(), ps.ContentSize.Width, FooterHeight()), index);
            }
        }
        internal static void DrawBrick(Graphics g, Brick b)
        {
            var r = b.Rect;
            if (b.BackColor.A > 0 && b.BackColor != Color.Transparent) using (var br = new SolidBrush(b.BackColor)) g.FillRectangle(br, r);
            if (b is TextBrick t)
            {
                var inner = new RectangleF(r.X + t.Padding.Left, r.Y + t.Padding.Top, Math.Max(1, r.Width - t.Padding.Left - t.Padding.Right), Math.Max(1, r.Height - t.Padding.Top - t.Padding.Bottom));
                using (var fb = new SolidBrush(t.ForeColor)) g.DrawString(t.Text, t.Font, fb, inner, t.StringFormat.Value);
            }
            else if (b is ImageBrick ib && ib.Image != null) g.DrawImage(ib.Image, r);
            if (b.Sides != BorderSide.None)
                using (var p = new Pen(b.BorderColor, b.BorderWidth))
                {
                    if ((b.Sides & BorderSide.Left) != 0) g.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom);
                    if ((b.Sides & BorderSide.Top) != 0) g.DrawLine(p, r.Left, r.Top, r.Right, r.Top);
                    if ((b.Sides & BorderSide.Right) != 0) g.DrawLine(p, r.Right, r.Top, r.Right, r.Bottom);
                    if ((b.Sides & BorderSide.Bottom) != 0) g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom);
                }
        }
        void DrawArea(Graphics g, PageArea a, RectangleF r, int index)
        {
            var aligns = new[] { StringAlignment.Near, StringAlignment.Center, StringAlignment.Far };
            var line = a.LineAlignment == BrickAlignment.Far ? StringAlignment.Far : a.LineAlignment == BrickAlignment.Center ? StringAlignment.Center : StringAlignment.Near;
            for (int i = 0; i < a.Content.Count && i < 3; i++)
            {
                var text = PageText(a.Content[i], index);
                // More than three texts: the rest join the right slot.
                if (i == 2 && a.Content.Count > 3) text = string.Join("  ", a.Content.Skip(2).Select(s => PageText(s, index)).Where(s => s.Length > 0));
                using (var sf = new StringFormat { Alignment = aligns[i], LineAlignment = line })
                    g.DrawString(text, a.Font, Brushes.Black, r, sf);
            }
        }
        internal string PageText(string s, int index) => (s ?? "")
            .Replace("[Page # of Pages #]", $"Page {index + 1} of {Pages.Count}").Replace("[Pages #]", Pages.Count.ToString())
            .Replace("[Page #]", (index + 1).ToString()).Replace("[Date Printed]", DateTime.Now.ToShortDateString())
            .Replace("[Time Printed]", DateTime.Now.ToShortTimeString()).Replace("[User Name]", Environment.UserName);

        /// <summary>The header and footer texts of page <paramref name="index"/> (for exports).</summary>
        internal IEnumerable<string> AreaTexts(PageArea a, int index) => a == null ? Enumerable.Empty<string>() : a.Content.Select(s => PageText(s, index)).Where(s => s.Length > 0);

        public void Print() => Print(null);
        public void Print(string printerName)
        {
            using (var doc = new PrintDocument())
            {
                if (!string.IsNullOrEmpty(printerName)) doc.PrinterSettings.PrinterName = printerName;
                doc.DefaultPageSettings.Landscape = PageSettings.Landscape;
                int i = 0;
                doc.PrintPage += (s, e) => { e.Graphics.PageUnit = GraphicsUnit.Display; DrawPage(e.Graphics, i++); e.HasMorePages = i < Pages.Count; };
                doc.Print();
            }
        }
        public void PrintDlg()
        {
            using (var dlg = new PrintDialog { UseEXDialog = true })
                if (dlg.ShowDialog() == DialogResult.OK) Print(dlg.PrinterSettings.PrinterName);
        }
        public void ShowPreview() => PreviewFormEx.Show();
        public void ShowPreviewDialog() => PreviewFormEx.ShowDialog();

        public void ExportToCsv(string path) => Exporter.Write(this, path, "csv", ExportOptions.Csv);
        public void ExportToCsv(string path, CsvExportOptions options) => Exporter.Write(this, path, "csv", options);
        public void ExportToText(string path) => Exporter.Write(this, path, "txt", ExportOptions.Text);
        public void ExportToText(string path, TextExportOptions options) => Exporter.Write(this, path, "txt", options);
        public void ExportToPdf(string path) => Exporter.Write(this, path, "pdf", null);
        public void ExportToPdf(string path, PdfExportOptions options) => Exporter.Write(this, path, "pdf", null);
        public void ExportToXls(string path) => Exporter.Write(this, path, "xls", null);
        public void ExportToXls(string path, XlsExportOptions options) => Exporter.Write(this, path, "xls", null);
        public void ExportToXlsx(string path) => Exporter.Write(this, path, "xlsx", null);
        public void ExportToXlsx(string path, XlsxExportOptions options) => Exporter.Write(this, path, "xlsx", null);
        public void ExportToHtml(string path) => Exporter.Write(this, path, "html", null);
    }

    /// <summary>Something a link can print; a GridControl is printed through its main view.</summary>
    public interface IPrintable { }

    public class LinkBase : Component
    {
        PrintingSystem ps;
        public PrintingSystem PrintingSystem { get => ps ?? (ps = new PrintingSystem()); set => ps = value; }
        public object PageHeaderFooter { get; set; } = new PageHeaderFooter();
        public bool Landscape { get; set; }
        public Margins Margins { get; set; } = new Margins(100, 100, 100, 100);
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public Size CustomPaperSize { get; set; }
        public string PaperName { get; set; }
        public event EventHandler<CreateAreaEventArgs> CreateReportHeaderArea, CreateMarginalHeaderArea;

        /// <summary>Lays the link's content into the printing system's pages.</summary>
        public virtual void CreateDocument()
        {
            var ps = PrintingSystem;
            ps.ClearContent();
            ps.PageSettings.Assign(Margins, PaperKind, Landscape);
            ps.PageHeaderFooter = PageHeaderFooter as PageHeaderFooter;
            CreateReportHeaderArea?.Invoke(this, new CreateAreaEventArgs(ps.Graph));
            CreateMarginalHeaderArea?.Invoke(this, new CreateAreaEventArgs(ps.Graph));
            var pre = new List<Brick>(ps.Graph.Bricks);
            ps.Graph.Bricks.Clear();
            CreateDetail(ps, pre.Count == 0 ? 0 : pre.Max(b => b.Rect.Bottom) + 5, pre);
        }
        internal virtual void CreateDetail(PrintingSystem ps, float top, List<Brick> pre) => ps.Paginate(pre);
        public void CreateDocument(PrintingSystem ps) { PrintingSystem = ps; CreateDocument(); }
        public void ShowPreview() { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.PreviewFormEx.Show(); }
        public void ShowPreviewDialog() { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.PreviewFormEx.ShowDialog(); }
        public void Print() { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.Print(); }
        public void Print(string printer) { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.Print(printer); }
        public void PrintDlg() { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.PrintDlg(); }
        public void ExportToPdf(string path) { CreateDocument(); PrintingSystem.ExportToPdf(path); }
        public void ExportToXls(string path) { CreateDocument(); PrintingSystem.ExportToXls(path); }
        public void ExportToXlsx(string path) { CreateDocument(); PrintingSystem.ExportToXlsx(path); }
        public void ExportToCsv(string path) { CreateDocument(); PrintingSystem.ExportToCsv(path); }
    }
    public class Link : LinkBase { }
    public class CreateAreaEventArgs : EventArgs { public CreateAreaEventArgs(BrickGraphics g) { Graph = g; } public BrickGraphics Graph { get; } }

    /// <summary>Prints a component: a GridControl's rows as a table under its column captions.</summary>
    public class PrintableComponentLink : LinkBase
    {
        public PrintableComponentLink() { }
        public PrintableComponentLink(PrintingSystem ps) { PrintingSystem = ps; }
        public IComponent Component { get; set; }
        internal override void CreateDetail(PrintingSystem ps, float top, List<Brick> pre)
        {
            if (Component is DevExpress.XtraGrid.GridControl grid)
            {
                var t = GridTable.From(grid);
                ps.Table = t;
                pre.AddRange(t.Layout(ps.PageSettings.ContentSize.Width, top));
            }
            ps.Paginate(pre);
        }
    }
}

namespace DevExpress.XtraPrintingLinks
{
    /// <summary>Several links printed one after another into one document.</summary>
    public class CompositeLink : DevExpress.XtraPrinting.LinkBase
    {
        public CompositeLink() { }
        public CompositeLink(DevExpress.XtraPrinting.PrintingSystem ps) { PrintingSystem = ps; }
        public List<DevExpress.XtraPrinting.LinkBase> Links { get; } = new List<DevExpress.XtraPrinting.LinkBase>();
    }
}

namespace DevExpress.XtraPrinting.Preview
{
    public class PrintControl : Panel
    {
        public bool ShowPageMargins { get; set; } = true;
        public PrintingSystem PrintingSystem { get; set; }
    }

    /// <summary>The preview window: the document's pages one under another, with print/export buttons.</summary>
    public class PrintPreviewFormEx : Form
    {
        readonly ToolStrip bar = new ToolStrip();
        readonly Dictionary<PrintingSystemCommand, ToolStripItem> buttons = new Dictionary<PrintingSystemCommand, ToolStripItem>();
        float zoom = 0.75f;

        public PrintPreviewFormEx(PrintingSystem ps)
        {
            PrintingSystem = ps;
            Text = "Preview";
            Size = new Size(900, 700);
            PrintControl = new PrintControl { Dock = DockStyle.Fill, AutoScroll = true, BackColor = SystemColors.AppWorkspace, PrintingSystem = ps };
            Controls.Add(PrintControl);
            Controls.Add(bar);
            Add(PrintingSystemCommand.Print, "Print", (s, e) => ps.PrintDlg());
            Add(PrintingSystemCommand.ZoomIn, "Zoom In", (s, e) => { zoom = Math.Min(3, zoom * 1.25f); Fill(); });
            Add(PrintingSystemCommand.ZoomOut, "Zoom Out", (s, e) => { zoom = Math.Max(0.2f, zoom / 1.25f); Fill(); });
            buttons[PrintingSystemCommand.Zoom] = buttons[PrintingSystemCommand.ZoomIn];
            Add(PrintingSystemCommand.ExportPdf, "PDF", (s, e) => Export("pdf"));
            Add(PrintingSystemCommand.ExportXlsx, "XLSX", (s, e) => Export("xlsx"));
            Add(PrintingSystemCommand.ExportXls, "XLS", (s, e) => Export("xls"));
            Add(PrintingSystemCommand.ExportCsv, "CSV", (s, e) => Export("csv"));
            buttons[PrintingSystemCommand.Save] = buttons[PrintingSystemCommand.ExportFile] = buttons[PrintingSystemCommand.ExportPdf];
            Add(PrintingSystemCommand.ClosePreview, "Close", (s, e) => Close());
            ps.AfterChange += (s, e) => Fill();
            Fill();
            ApplyCommands();
        }
        public PrintingSystem PrintingSystem { get; }
        public PrintControl PrintControl { get; }

        void Add(PrintingSystemCommand c, string text, EventHandler click) { var b = new ToolStripButton(text, null, click); bar.Items.Add(b); buttons[c] = b; }
        internal void ApplyCommands()
        {
            foreach (var kv in PrintingSystem.Commands) if (buttons.TryGetValue(kv.Key, out var b)) b.Visible = kv.Value != CommandVisibility.None;
        }
        void Export(string ext)
        {
            using (var dlg = new SaveFileDialog { Filter = ext.ToUpperInvariant() + "|*." + ext, FileName = PrintingSystem.DocumentName + "." + ext })
            {
                if (dlg.ShowDialog(this) != DialogResult.OK) return;
                Exporter.Write(PrintingSystem, dlg.FileName, ext, null);
                if (PrintingSystem.ExportOptions.PrintPreview.ActionAfterExport == ActionAfterExport.Open ||
                    PrintingSystem.ExportOptions.PrintPreview.ActionAfterExport == ActionAfterExport.AskUser &&
                    MessageBox.Show(this, "Open the exported file?", Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    try { System.Diagnostics.Process.Start(dlg.FileName); } catch (Exception) { }
            }
        }
        /// <summary>One picture per page, drawn at the current zoom.</summary>
        void Fill()
        {
            var pc = PrintControl;
            foreach (Control c in pc.Controls.Cast<Control>().ToList()) { c.Dispose(); }
            pc.Controls.Clear();
            var ps = PrintingSystem;
            int y = 10;
            for (int i = 0; i < ps.Pages.Count; i++)
            {
                var size = ps.PageSettings.PageSize;
                var bmp = new Bitmap(Math.Max(1, (int)(size.Width * zoom)), Math.Max(1, (int)(size.Height * zoom)));
                using (var g = Graphics.FromImage(bmp)) { g.ScaleTransform(zoom, zoom); ps.DrawPage(g, i); }
                pc.Controls.Add(new PictureBox { Image = bmp, SizeMode = PictureBoxSizeMode.AutoSize, Location = new Point(10, y), BorderStyle = BorderStyle.FixedSingle });
                y += bmp.Height + 10;
            }
        }
    }
}
