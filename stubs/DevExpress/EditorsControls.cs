// Stand-in for the forms, containers, labels, buttons and list controls of DevExpress.XtraEditors
// (XtraForm, XtraUserControl, XtraMessageBox, LabelControl, SimpleButton, PanelControl, GroupControl,
// SplitContainerControl, ListBoxControl, CheckedListBoxControl, ImageListBoxControl) on WinForms.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public enum FormBorderEffect { Default, None, Shadow, Glow }
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }
    public enum ImageAlignToText { None, LeftTop, LeftCenter, LeftBottom, RightTop, RightCenter, RightBottom, TopLeft, TopCenter, TopRight, BottomLeft, BottomCenter, BottomRight }
    public enum ImageLocation { Default, TopCenter, TopLeft, TopRight, MiddleCenter, MiddleLeft, MiddleRight, BottomCenter, BottomLeft, BottomRight }
    public enum GroupElementLocation { Default, BeforeText, AfterText }

    public class XtraForm : Form
    {
        public XtraForm()
        {
            Appearance.Changed += (s, e) => { if (!Appearance.BackColor.IsEmpty) BackColor = Appearance.BackColor; if (!Appearance.ForeColor.IsEmpty) ForeColor = Appearance.ForeColor; if (Appearance.Font != null) Font = Appearance.Font; };
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public FormBorderEffect FormBorderEffect { get; set; }
        public bool AllowFormSkin { get; set; } = true;
        public bool AllowMdiBar { get; set; }
        public DefaultBoolean AllowHtmlText { get; set; } = DefaultBoolean.Default;
        public FormIconOptions IconOptions { get; } = new FormIconOptions();
    }
    public class FormIconOptions { public Image Image { get; set; } public Icon Icon { get; set; } }

    public class XtraUserControl : UserControl
    {
        public XtraUserControl()
        {
            Appearance.Changed += (s, e) => { if (!Appearance.BackColor.IsEmpty) BackColor = Appearance.BackColor; if (!Appearance.ForeColor.IsEmpty) ForeColor = Appearance.ForeColor; if (Appearance.Font != null) Font = Appearance.Font; };
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
    }

    /// <summary>Message boxes: hand on to the WinForms MessageBox.</summary>
    public static class XtraMessageBox
    {
        public static bool AllowHtmlText { get; set; }
        public static bool SmartTextWrap { get; set; }
        public static DialogResult Show(string text) => MessageBox.Show(text);
        public static DialogResult Show(string text, string caption) => MessageBox.Show(text, caption);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(text, caption, buttons);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(text, caption, buttons, icon);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) => MessageBox.Show(text, caption, buttons, icon, def);
        public static DialogResult Show(IWin32Window owner, string text) => MessageBox.Show(owner, text);
        public static DialogResult Show(IWin32Window owner, string text, string caption) => MessageBox.Show(owner, text, caption);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(owner, text, caption, buttons);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(owner, text, caption, buttons, icon);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) => MessageBox.Show(owner, text, caption, buttons, icon, def);
        public static DialogResult Show(UserLookAndFeel lf, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(text, caption, buttons, icon);
        public static DialogResult Show(UserLookAndFeel lf, IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(owner, text, caption, buttons, icon);
    }

    /// <summary>A label; Appearance sets its colours, font and alignment; AllowHtmlString shows
    /// &lt;b&gt;/&lt;i&gt;/&lt;u&gt;/&lt;color&gt; markup as plain text.</summary>
    public class LabelControl : Label
    {
        string rawText = "";
        bool html;
        public LabelControl()
        {
            AutoSize = true;
            Appearance.Changed += (s, e) => ApplyAppearance();
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHovered { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public ToolTipController ToolTipController { get; set; }
        string toolTip;
        public string ToolTip { get => toolTip; set { toolTip = value; (ToolTipController ?? ToolTipController.DefaultController).SetToolTip(this, value); } }
        public string ToolTipTitle { get; set; }
        public ToolTipIconType ToolTipIconType { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public ImageAlignToText ImageAlignToText { get; set; }
        public LineOrientation LineOrientation { get; set; }
        public bool LineVisible { get; set; }
        public LabelAutoSizeMode AutoSizeMode
        {
            get => autoSizeMode;
            set { autoSizeMode = value; AutoSize = value != LabelAutoSizeMode.None && value != LabelAutoSizeMode.Vertical; if (value == LabelAutoSizeMode.Vertical) FitHeight(); }
        }
        LabelAutoSizeMode autoSizeMode;
        public new BorderStyles BorderStyle
        {
            get => border;
            set { border = value; base.BorderStyle = value == BorderStyles.NoBorder || value == BorderStyles.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        BorderStyles border;
        public bool AllowHtmlString { get => html; set { html = value; base.Text = rawText; Invalidate(); } }
        public DefaultBoolean AllowHtmlStringInCaption { get; set; } = DefaultBoolean.Default;

        bool drawing;
        /// <summary>The text as set (with markup); painting and sizing see it without markup.</summary>
        public override string Text
        {
            get => drawing ? Shown(rawText) : rawText;
            set { rawText = value ?? ""; base.Text = rawText; if (autoSizeMode == LabelAutoSizeMode.Vertical) FitHeight(); }
        }
        protected override void OnPaint(PaintEventArgs e) { drawing = true; try { base.OnPaint(e); } finally { drawing = false; } }
        public override Size GetPreferredSize(Size proposedSize) { drawing = true; try { return base.GetPreferredSize(proposedSize); } finally { drawing = false; } }
        string Shown(string s) => html ? HtmlText.Strip(s) : s;
        void FitHeight()
        {
            if (Width <= 0) return;
            var sz = TextRenderer.MeasureText(Shown(rawText), Font, new Size(Width, int.MaxValue), TextFormatFlags.WordBreak);
            Height = sz.Height + Padding.Vertical;
        }
        protected override void OnResize(EventArgs e) { base.OnResize(e); if (autoSizeMode == LabelAutoSizeMode.Vertical && !AutoSize) { var h = Height; FitHeight(); } }
        void ApplyAppearance()
        {
            var a = Appearance;
            if (!a.BackColor.IsEmpty) BackColor = a.BackColor;
            if (!a.ForeColor.IsEmpty) ForeColor = a.ForeColor;
            if (a.Font != null) Font = a.Font;
            if (a.Image != null) { Image = a.Image; ImageAlign = a.ImageAlign; }
            TextAlign = a.TextOptions.ToContentAlignment(ContentAlignment.TopLeft);
            AutoEllipsis = a.TextOptions.Trimming == Trimming.EllipsisCharacter || a.TextOptions.Trimming == Trimming.EllipsisWord;
        }
    }
    public enum LineOrientation { Default, Horizontal, Vertical }

    public class HyperlinkLabelControl : LabelControl
    {
        public HyperlinkLabelControl() { Cursor = Cursors.Hand; ForeColor = Color.Blue; }
        public event EventHandler<HyperlinkClickEventArgs> HyperlinkClick;
        protected override void OnClick(EventArgs e) { base.OnClick(e); HyperlinkClick?.Invoke(this, new HyperlinkClickEventArgs { Text = Text }); }
    }
    public class HyperlinkClickEventArgs : EventArgs { public string Text { get; set; } public string Link { get; set; } }

    /// <summary>Strips simple HTML-like markup (&lt;b&gt;, &lt;br&gt;, &lt;color=..&gt;) to plain text.</summary>
    public static class HtmlText
    {
        public static string Strip(string s)
        {
            if (string.IsNullOrEmpty(s) || s.IndexOf('<') < 0) return s;
            s = System.Text.RegularExpressions.Regex.Replace(s, "<br\\s*/?>", Environment.NewLine, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            return System.Text.RegularExpressions.Regex.Replace(s, "</?(b|i|u|s|color|backcolor|size|href|font|image|nbsp)[^>]*>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
        }
    }

    public class SimpleButtonImageOptions
    {
        internal Action Changed;
        Image image; ImageLocation location;
        public Image Image { get => image; set { image = value; Changed?.Invoke(); } }
        public ImageLocation Location { get => location; set { location = value; Changed?.Invoke(); } }
        public object ImageList { get; set; }
        public int ImageIndex { get; set; } = -1;
        public ImageAlignToText ImageToTextAlignment { get; set; }
    }

    public class SimpleButton : Button
    {
        object imageList; int imageIndex = -1;
        public SimpleButton()
        {
            Appearance.Changed += (s, e) =>
            {
                if (!Appearance.BackColor.IsEmpty) { BackColor = Appearance.BackColor; UseVisualStyleBackColor = false; }
                if (!Appearance.ForeColor.IsEmpty) ForeColor = Appearance.ForeColor;
                if (Appearance.Font != null) Font = Appearance.Font;
                TextAlign = Appearance.TextOptions.ToContentAlignment(ContentAlignment.MiddleCenter);
            };
            ImageOptions.Changed = ApplyImage;
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHovered { get; } = new AppearanceObject();
        public AppearanceObject AppearancePressed { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public SimpleButtonImageOptions ImageOptions { get; } = new SimpleButtonImageOptions();
        public ToolTipController ToolTipController { get; set; }
        string toolTip;
        public string ToolTip { get => toolTip; set { toolTip = value; (ToolTipController ?? ToolTipController.DefaultController).SetToolTip(this, value); } }
        public SuperToolTip SuperTip { get; set; }
        public bool AllowFocus { get => GetStyle(ControlStyles.Selectable); set { SetStyle(ControlStyles.Selectable, value); TabStop = value; } }
        public bool AutoWidthInLayoutControl { get; set; }
        public DefaultBoolean AllowHtmlDraw { get; set; } = DefaultBoolean.Default;
        public bool AllowGlyphSkinning { get; set; }
        public BorderStyles ButtonStyle
        {
            get => buttonStyle;
            set { buttonStyle = value; FlatStyle = value == BorderStyles.Default || value == BorderStyles.Style3D ? FlatStyle.Standard : value == BorderStyles.NoBorder ? FlatStyle.Flat : FlatStyle.Popup; if (value == BorderStyles.NoBorder) FlatAppearance.BorderSize = 0; }
        }
        BorderStyles buttonStyle;
        public new Image Image { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public ImageLocation ImageLocation { get => ImageOptions.Location; set => ImageOptions.Location = value; }
        public new object ImageList { get => imageList; set { imageList = value; ApplyImage(); } }
        public new int ImageIndex { get => imageIndex; set { imageIndex = value; ApplyImage(); } }
        void ApplyImage()
        {
            var img = ImageOptions.Image ?? ImageCollection.GetImage(imageList, imageIndex);
            base.Image = img;
            if (img == null) return;
            switch (ImageOptions.Location)
            {
                case ImageLocation.MiddleCenter: ImageAlign = ContentAlignment.MiddleCenter; TextImageRelation = TextImageRelation.Overlay; break;
                case ImageLocation.MiddleRight: ImageAlign = ContentAlignment.MiddleRight; TextImageRelation = TextImageRelation.TextBeforeImage; break;
                case ImageLocation.TopCenter: ImageAlign = ContentAlignment.TopCenter; TextImageRelation = TextImageRelation.ImageAboveText; break;
                case ImageLocation.BottomCenter: ImageAlign = ContentAlignment.BottomCenter; TextImageRelation = TextImageRelation.TextAboveImage; break;
                default: ImageAlign = ContentAlignment.MiddleLeft; TextImageRelation = TextImageRelation.ImageBeforeText; break;
            }
        }
    }

    public class DropDownButton : SimpleButton
    {
        public object DropDownControl { get; set; }
        public event EventHandler ArrowButtonClick;
    }

    public class CheckButton : SimpleButton
    {
        bool isChecked;
        public bool Checked { get => isChecked; set { if (isChecked == value) return; isChecked = value; FlatStyle = value ? FlatStyle.Flat : FlatStyle.Standard; CheckedChanged?.Invoke(this, EventArgs.Empty); } }
        public event EventHandler CheckedChanged;
        protected override void OnClick(EventArgs e) { Checked = !Checked; base.OnClick(e); }
    }

    /// <summary>A panel with border style, appearance and an optional content image.</summary>
    public class PanelControl : Panel, ISupportInitialize
    {
        public void BeginInit() => SuspendLayout();
        public void EndInit() => ResumeLayout();
        BorderStyles border; Image contentImage; ContentAlignment contentAlign = ContentAlignment.MiddleCenter;
        public PanelControl()
        {
            base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            Appearance.Changed += (s, e) => { if (!Appearance.BackColor.IsEmpty) BackColor = Appearance.BackColor; if (!Appearance.ForeColor.IsEmpty) ForeColor = Appearance.ForeColor; if (Appearance.Font != null) Font = Appearance.Font; Invalidate(); };
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public DefaultBoolean AllowHtmlText { get; set; } = DefaultBoolean.Default;
        public bool AllowTouchScroll { get; set; }
        public ToolTipController ToolTipController { get; set; }
        string toolTip;
        public string ToolTip { get => toolTip; set { toolTip = value; (ToolTipController ?? ToolTipController.DefaultController).SetToolTip(this, value); } }
        public new BorderStyles BorderStyle
        {
            get => border;
            set { border = value; base.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : value == BorderStyles.Style3D ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public Image ContentImage { get => contentImage; set { contentImage = value; Invalidate(); } }
        public ContentAlignment ContentImageAlignment { get => contentAlign; set { contentAlign = value; Invalidate(); } }
        protected override void OnPaintBackground(PaintEventArgs e)
        {
            if (!Appearance.BackColor2.IsEmpty && Width > 0 && Height > 0)
                using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Appearance.BackColor, Appearance.BackColor2, Appearance.GradientMode)) e.Graphics.FillRectangle(b, ClientRectangle);
            else base.OnPaintBackground(e);
            if (contentImage != null)
            {
                var s = contentImage.Size; var r = ClientRectangle;
                int x = contentAlign.ToString().EndsWith("Left") ? 0 : contentAlign.ToString().EndsWith("Right") ? r.Width - s.Width : (r.Width - s.Width) / 2;
                int y = contentAlign.ToString().StartsWith("Top") ? 0 : contentAlign.ToString().StartsWith("Bottom") ? r.Height - s.Height : (r.Height - s.Height) / 2;
                e.Graphics.DrawImage(contentImage, x, y, s.Width, s.Height);
            }
        }
    }

    /// <summary>A group box: a panel with a caption bar (Text) drawn at its top.</summary>
    public class GroupControl : PanelControl
    {
        bool showCaption = true;
        public GroupControl()
        {
            AppearanceCaption.Changed += (s, e) => { UpdatePadding(); Invalidate(); };
            UpdatePadding();
        }
        public AppearanceObject AppearanceCaption { get; } = new AppearanceObject();
        public bool ShowCaption { get => showCaption; set { showCaption = value; UpdatePadding(); Invalidate(); } }
        public Locations CaptionLocation { get; set; }
        public Image CaptionImage { get; set; }
        public GroupElementLocation CaptionImageLocation { get; set; }
        int CaptionHeight => showCaption ? (AppearanceCaption.Font ?? Font).Height + 6 : 0;
        void UpdatePadding() => Padding = new Padding(2, CaptionHeight + 1, 2, 2);
        public override Rectangle DisplayRectangle
        {
            get { var r = base.DisplayRectangle; return r; }
        }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); UpdatePadding(); }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); Invalidate(); }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!showCaption) return;
            var r = new Rectangle(0, 0, Width, CaptionHeight);
            var back = AppearanceCaption.BackColor.IsEmpty ? SystemColors.ControlLight : AppearanceCaption.BackColor;
            using (var b = new SolidBrush(back)) e.Graphics.FillRectangle(b, r);
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, r.Bottom - 1, Width, r.Bottom - 1);
            int x = 4;
            if (CaptionImage != null) { e.Graphics.DrawImage(CaptionImage, x, (r.Height - 16) / 2, 16, 16); x += 20; }
            TextRenderer.DrawText(e.Graphics, HtmlText.Strip(Text), AppearanceCaption.Font ?? Font, new Rectangle(x, 0, Width - x - 4, r.Height),
                AppearanceCaption.ForeColor.IsEmpty ? ForeColor : AppearanceCaption.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.Left);
        }
    }

    public enum SplitFixedPanel { None, Panel1, Panel2 }
    public enum SplitPanelVisibility { Both, Panel1, Panel2 }

    public class SplitGroupPanel : GroupControl
    {
        public SplitGroupPanel() { ShowCaption = false; BorderStyle = BorderStyles.NoBorder; Dock = DockStyle.Fill; }
    }

    /// <summary>Two panels with a splitter (WinForms SplitContainer); Panel1/Panel2 hold the controls.</summary>
    public class SplitContainerControl : Control, ISupportInitialize
    {
        readonly SplitContainer split = new SplitContainer { Dock = DockStyle.Fill };
        bool horizontal = true; int position = -1;
        public SplitContainerControl()
        {
            Panel1 = new SplitGroupPanel(); Panel2 = new SplitGroupPanel();
            split.Panel1.Controls.Add(Panel1); split.Panel2.Controls.Add(Panel2);
            split.SplitterMoved += (s, e) => { position = split.SplitterDistance; SplitterPositionChanged?.Invoke(this, EventArgs.Empty); SplitterMoved?.Invoke(this, EventArgs.Empty); };
            Controls.Add(split);
            Size = new Size(400, 200);
        }
        public SplitGroupPanel Panel1 { get; }
        public SplitGroupPanel Panel2 { get; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public BorderStyles BorderStyle { get; set; }
        public bool Horizontal { get => horizontal; set { horizontal = value; split.Orientation = value ? Orientation.Vertical : Orientation.Horizontal; ApplyPosition(); } }
        public int SplitterPosition { get => split.SplitterDistance; set { position = value; ApplyPosition(); } }
        public SplitFixedPanel FixedPanel { get => (SplitFixedPanel)(int)split.FixedPanel; set => split.FixedPanel = (FixedPanel)(int)value; }
        public SplitPanelVisibility PanelVisibility
        {
            get => split.Panel1Collapsed ? SplitPanelVisibility.Panel2 : split.Panel2Collapsed ? SplitPanelVisibility.Panel1 : SplitPanelVisibility.Both;
            set { split.Panel1Collapsed = value == SplitPanelVisibility.Panel2; split.Panel2Collapsed = value == SplitPanelVisibility.Panel1; }
        }
        public bool Collapsed { get => split.Panel1Collapsed || split.Panel2Collapsed; set { if (FixedPanel == SplitFixedPanel.Panel2) split.Panel2Collapsed = value; else split.Panel1Collapsed = value; } }
        public SplitFixedPanel CollapsePanel { get; set; }
        public bool IsSplitterFixed { get => split.IsSplitterFixed; set => split.IsSplitterFixed = value; }
        public bool ShowCaption { get; set; }
        public event EventHandler SplitterPositionChanged;
        public event EventHandler SplitterMoved;
        void ApplyPosition()
        {
            int size = horizontal ? split.Width : split.Height;
            if (position >= 0 && size > position + split.SplitterWidth) try { split.SplitterDistance = position; } catch (InvalidOperationException) { }
        }
        protected override void OnSizeChanged(EventArgs e) { base.OnSizeChanged(e); if (split != null) ApplyPosition(); }
        public void BeginInit() { }
        public void EndInit() => ApplyPosition();
    }

    public class XtraScrollableControl : ScrollableControl, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public XtraScrollableControl() { AutoScroll = true; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
    }

    public class ListBoxDrawItemEventArgs : EventArgs
    {
        public ListBoxDrawItemEventArgs(DrawItemEventArgs e, object item, AppearanceObject appearance)
        {
            Inner = e; Item = item; Appearance = appearance; Cache = new Utils.Drawing.GraphicsCache(e.Graphics);
        }
        internal DrawItemEventArgs Inner;
        public Graphics Graphics => Inner.Graphics;
        public Utils.Drawing.GraphicsCache Cache { get; }
        public Rectangle Bounds => Inner.Bounds;
        public int Index => Inner.Index;
        public object Item { get; }
        public DrawItemState State => Inner.State;
        public AppearanceObject Appearance { get; }
        public bool Handled { get; set; }
    }
    public delegate void ListBoxDrawItemEventHandler(object sender, ListBoxDrawItemEventArgs e);

    /// <summary>Base of the list controls: a WinForms ListBox (or CheckedListBox) showing Items or a
    /// DataSource (DisplayMember/ValueMember).</summary>
    public abstract class BaseListBoxControl : Control, ISupportInitialize
    {
        public void BeginInit() => List.BeginUpdate();
        public void EndInit() { List.EndUpdate(); Reload(); }
        protected readonly ListBox List;
        object dataSource; string displayMember = "", valueMember = "";
        protected BaseListBoxControl(ListBox list)
        {
            List = list;
            list.Dock = DockStyle.Fill;
            list.IntegralHeight = false;
            list.DrawMode = DrawMode.OwnerDrawFixed;
            list.DrawItem += OnListDrawItem;
            list.SelectedIndexChanged += (s, e) => { SelectedIndexChanged?.Invoke(this, EventArgs.Empty); SelectedValueChanged?.Invoke(this, EventArgs.Empty); };
            list.Click += (s, e) => OnClick(e);
            list.DoubleClick += (s, e) => OnDoubleClick(e);
            list.MouseDown += (s, e) => OnMouseDown(e);
            list.MouseUp += (s, e) => OnMouseUp(e);
            list.MouseMove += (s, e) => OnMouseMove(e);
            list.KeyDown += (s, e) => OnKeyDown(e);
            list.KeyPress += (s, e) => OnKeyPress(e);
            list.KeyUp += (s, e) => OnKeyUp(e);
            list.GotFocus += (s, e) => OnGotFocus(e);
            list.LostFocus += (s, e) => OnLostFocus(e);
            Controls.Add(list);
            Size = new Size(120, 95);
            Appearance.Changed += (s, e) => { if (!Appearance.BackColor.IsEmpty) List.BackColor = Appearance.BackColor; if (!Appearance.ForeColor.IsEmpty) List.ForeColor = Appearance.ForeColor; if (Appearance.Font != null) List.Font = Appearance.Font; };
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;
        public event ListBoxDrawItemEventHandler DrawItem;
        public BorderStyles BorderStyle { get => border; set { border = value; List.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; } }
        BorderStyles border;
        public int ItemHeight { get => List.ItemHeight; set => List.ItemHeight = Math.Max(1, value); }
        public bool MultiColumn { get => List.MultiColumn; set => List.MultiColumn = value; }
        public int ColumnWidth { get => List.ColumnWidth; set => List.ColumnWidth = value; }
        public bool HotTrackItems { get; set; }
        public bool HorizontalScrollbar { get => List.HorizontalScrollbar; set => List.HorizontalScrollbar = value; }
        public SelectionMode SelectionMode { get => List.SelectionMode; set => List.SelectionMode = value; }
        public SortOrder SortOrder { get => sortOrder; set { sortOrder = value; Reload(); } }
        SortOrder sortOrder;
        public int TopIndex { get => List.TopIndex; set => List.TopIndex = value; }

        public object DataSource { get => dataSource; set { dataSource = value; Reload(); } }
        public string DisplayMember { get => displayMember; set { displayMember = value ?? ""; Reload(); } }
        public string ValueMember { get => valueMember; set { valueMember = value ?? ""; Reload(); } }

        /// <summary>The entries shown (items or data source rows).</summary>
        protected abstract IList Entries { get; }
        protected IList DataRows() => dataSource == null ? null : new RepositoryItemLookUpEditBase { DataSource = dataSource }.GetRows();

        protected void Reload()
        {
            int sel = List.SelectedIndex;
            List.BeginUpdate();
            List.Items.Clear();
            var rows = new List<object>();
            foreach (var e in Entries) rows.Add(e);
            if (sortOrder != SortOrder.None)
            {
                rows.Sort((a, b) => string.Compare(TextOf(a), TextOf(b), StringComparison.CurrentCulture));
                if (sortOrder == SortOrder.Descending) rows.Reverse();
            }
            foreach (var r in rows) List.Items.Add(new Entry(this, r));
            List.EndUpdate();
            if (sel < List.Items.Count) List.SelectedIndex = sel;
        }
        sealed class Entry
        {
            readonly BaseListBoxControl o; public readonly object Item;
            public Entry(BaseListBoxControl o, object item) { this.o = o; Item = item; }
            public override string ToString() => o.TextOf(Item);
        }
        protected object ItemAt(int i) => i >= 0 && i < List.Items.Count ? ((Entry)List.Items[i]).Item : null;
        protected internal virtual string TextOf(object item)
        {
            if (item is ListBoxItem li) return li.ToString();
            if (dataSource != null) return Convert.ToString(RepositoryItemLookUpEditBase.GetField(item, displayMember));
            return Convert.ToString(item);
        }
        protected virtual object ValueOf(object item)
        {
            if (item is ListBoxItem li) return li.Value;
            if (dataSource != null) return RepositoryItemLookUpEditBase.GetField(item, valueMember);
            return item;
        }

        public int ItemCount => List.Items.Count;
        public int SelectedIndex { get => List.SelectedIndex; set => List.SelectedIndex = value < List.Items.Count ? value : -1; }
        public object SelectedItem { get => ItemAt(List.SelectedIndex); set { for (int i = 0; i < List.Items.Count; i++) if (Equals(ItemAt(i), value)) { List.SelectedIndex = i; return; } } }
        public object SelectedValue
        {
            get => List.SelectedIndex < 0 ? null : ValueOf(ItemAt(List.SelectedIndex));
            set { for (int i = 0; i < List.Items.Count; i++) if (Equals(ValueOf(ItemAt(i)), value) || Convert.ToString(ValueOf(ItemAt(i))) == Convert.ToString(value)) { List.SelectedIndex = i; return; } List.SelectedIndex = -1; }
        }
        public List<object> SelectedItems { get { var l = new List<object>(); foreach (int i in List.SelectedIndices) l.Add(ItemAt(i)); return l; } }
        public int[] SelectedIndices { get { var l = new List<int>(); foreach (int i in List.SelectedIndices) l.Add(i); return l.ToArray(); } }
        public override string Text { get => List.SelectedIndex < 0 ? "" : TextOf(ItemAt(List.SelectedIndex)); set { for (int i = 0; i < List.Items.Count; i++) if (TextOf(ItemAt(i)) == value) { List.SelectedIndex = i; return; } } }
        public object GetItem(int index) => ItemAt(index);
        public string GetItemText(int index) => index < 0 || index >= List.Items.Count ? "" : TextOf(ItemAt(index));
        public object GetItemValue(int index) => index < 0 || index >= List.Items.Count ? null : ValueOf(ItemAt(index));
        public void SetSelected(int index, bool value) => List.SetSelected(index, value);
        public bool IsSelected(int index) => List.GetSelected(index);
        public void ClearSelected() => List.ClearSelected();
        public int IndexFromPoint(Point p) => List.IndexFromPoint(p);
        public int FindString(string s) => List.FindString(s);
        public Rectangle GetItemRectangle(int index) => List.GetItemRectangle(index);
        public void BeginUpdate() => List.BeginUpdate();
        public void EndUpdate() { List.EndUpdate(); }
        public new void Refresh() { Reload(); base.Refresh(); }
        public new bool Focus() => List.Focus();
        public override bool Focused => List.Focused;

        protected virtual Image ImageOf(object item, int index) => null;
        void OnListDrawItem(object sender, DrawItemEventArgs e)
        {
            var item = ItemAt(e.Index);
            var app = new AppearanceObject();
            app.Assign(Appearance);
            if ((e.State & DrawItemState.Selected) != 0) { app.BackColor = SystemColors.Highlight; app.ForeColor = SystemColors.HighlightText; }
            var args = new ListBoxDrawItemEventArgs(e, item, app);
            DrawItem?.Invoke(this, args);
            if (args.Handled || e.Index < 0) return;
            using (var b = new SolidBrush(app.BackColor.IsEmpty ? List.BackColor : app.BackColor)) e.Graphics.FillRectangle(b, e.Bounds);
            int x = e.Bounds.X + 2;
            x = DrawExtra(e, item, x);
            var img = ImageOf(item, e.Index);
            if (img != null) { e.Graphics.DrawImage(img, x, e.Bounds.Y + Math.Max(0, (e.Bounds.Height - img.Height) / 2), Math.Min(img.Width, e.Bounds.Height), Math.Min(img.Height, e.Bounds.Height)); x += Math.Min(img.Width, e.Bounds.Height) + 3; }
            TextRenderer.DrawText(e.Graphics, TextOf(item), app.Font ?? List.Font, new Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height),
                app.ForeColor.IsEmpty ? List.ForeColor : app.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            if ((e.State & DrawItemState.Focus) != 0) e.DrawFocusRectangle();
        }
        protected virtual int DrawExtra(DrawItemEventArgs e, object item, int x) => x;
    }

    public class ListBoxControl : BaseListBoxControl
    {
        public ListBoxControl() : base(new ListBox()) { Items.Changed = Reload; }
        public ListBoxItemCollection Items { get; } = new ListBoxItemCollection();
        protected override IList Entries => (IList)DataRows() ?? Items;
        public void SetItemValue(object value, int index)
        {
            if (DataSource == null && index >= 0 && index < Items.Count) { Items[index] = value; }
        }
    }

    public class ImageListBoxControl : BaseListBoxControl
    {
        public ImageListBoxControl() : base(new ListBox()) { Items.Changed = Reload; }
        public ImageListBoxItemCollection Items { get; } = new ImageListBoxItemCollection();
        public object ImageList { get; set; }
        public string ImageIndexMember { get; set; } = "";
        protected override IList Entries => (IList)DataRows() ?? Items;
        protected override Image ImageOf(object item, int index)
        {
            int i = item is ImageListBoxItem li ? li.ImageIndex :
                ImageIndexMember != "" && int.TryParse(Convert.ToString(RepositoryItemLookUpEditBase.GetField(item, ImageIndexMember)), out var n) ? n : -1;
            return ImageCollection.GetImage(ImageList, i);
        }
    }

    /// <summary>A list with check boxes: Items are CheckedListBoxItems (or data source rows).</summary>
    public class BaseCheckedListBoxControl : BaseListBoxControl
    {
        readonly Dictionary<object, CheckState> rowStates = new Dictionary<object, CheckState>();
        public BaseCheckedListBoxControl() : base(new ListBox())
        {
            Items.Changed = Reload;
            List.MouseClick += (s, e) =>
            {
                int i = List.IndexFromPoint(e.Location);
                if (i >= 0 && (CheckOnClick || e.X < List.GetItemRectangle(i).X + ItemHeight + 2)) Toggle(i);
            };
            List.KeyPress += (s, e) => { if (e.KeyChar == ' ' && List.SelectedIndex >= 0) Toggle(List.SelectedIndex); };
        }
        public CheckedListBoxItemCollection Items { get; } = new CheckedListBoxItemCollection();
        public bool CheckOnClick { get; set; }
        public string CheckMember { get; set; } = "";
        public event Controls.ItemCheckEventHandler ItemCheck;
        public event ItemCheckingEventHandler ItemChecking;
        protected override IList Entries => (IList)DataRows() ?? Items;

        void Toggle(int i)
        {
            if (ItemAt(i) is CheckedListBoxItem ci && !ci.Enabled) return;
            SetItemCheckState(i, GetItemCheckState(i) == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked);
        }
        public CheckState GetItemCheckState(int index)
        {
            var item = ItemAt(index);
            if (item is CheckedListBoxItem ci) return ci.CheckState;
            if (item != null && CheckMember != "" && RepositoryItemLookUpEditBase.GetField(item, CheckMember) is bool b) return b ? CheckState.Checked : CheckState.Unchecked;
            return item != null && rowStates.TryGetValue(item, out var s) ? s : CheckState.Unchecked;
        }
        public void SetItemCheckState(int index, CheckState state)
        {
            var item = ItemAt(index);
            if (item == null) return;
            var old = GetItemCheckState(index);
            if (old == state) return;
            var ch = new ItemCheckingEventArgs(index, state, old);
            ItemChecking?.Invoke(this, ch);
            if (ch.Cancel) return;
            if (item is CheckedListBoxItem ci) ci.CheckState = ch.NewValue; else rowStates[item] = ch.NewValue;
            List.Invalidate(List.GetItemRectangle(index));
            ItemCheck?.Invoke(this, new Controls.ItemCheckEventArgs(index, ch.NewValue));
        }
        public bool GetItemChecked(int index) => GetItemCheckState(index) == CheckState.Checked;
        public void SetItemChecked(int index, bool value) => SetItemCheckState(index, value ? CheckState.Checked : CheckState.Unchecked);
        public void CheckAll() { for (int i = 0; i < ItemCount; i++) SetItemChecked(i, true); }
        public void UnCheckAll() { for (int i = 0; i < ItemCount; i++) SetItemChecked(i, false); }
        public bool GetItemEnabled(int index) => !(ItemAt(index) is CheckedListBoxItem ci) || ci.Enabled;

        public class CheckedIndexCollection : List<int> { }
        public class CheckedItemCollection : List<object> { }
        public CheckedIndexCollection CheckedIndices { get { var l = new CheckedIndexCollection(); for (int i = 0; i < ItemCount; i++) if (GetItemChecked(i)) l.Add(i); return l; } }
        public CheckedItemCollection CheckedItems { get { var l = new CheckedItemCollection(); for (int i = 0; i < ItemCount; i++) if (GetItemChecked(i)) l.Add(ItemAt(i)); return l; } }
        public int CheckedItemsCount => CheckedIndices.Count;

        protected override int DrawExtra(DrawItemEventArgs e, object item, int x)
        {
            var st = GetItemCheckState(e.Index);
            int size = Math.Min(13, e.Bounds.Height - 2);
            var r = new Rectangle(x, e.Bounds.Y + (e.Bounds.Height - size) / 2, size, size);
            ControlPaint.DrawCheckBox(e.Graphics, r, (st == CheckState.Checked ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat | (GetItemEnabled(e.Index) ? 0 : ButtonState.Inactive));
            return x + size + 4;
        }
    }

    public class CheckedListBoxControl : BaseCheckedListBoxControl { }
}

namespace DevExpress.XtraEditors.DXErrorProvider
{
    public enum ErrorType { Default, None, Information, Warning, Critical, User1, User2, User3, User4, User5, User6, User7, User8, User9 }

    /// <summary>Shows an error icon with text next to a control (WinForms ErrorProvider).</summary>
    public class DXErrorProvider : Component, ISupportInitialize
    {
        readonly ErrorProvider provider = new ErrorProvider { BlinkStyle = ErrorBlinkStyle.NeverBlink };
        readonly Dictionary<Control, string> errors = new Dictionary<Control, string>();
        public DXErrorProvider() { }
        public DXErrorProvider(IContainer container) { container?.Add(this); }
        public ContainerControl ContainerControl { get => provider.ContainerControl; set => provider.ContainerControl = value; }
        public bool HasErrors { get { foreach (var v in errors.Values) if (!string.IsNullOrEmpty(v)) return true; return false; } }
        public void SetError(Control c, string text) => SetError(c, text, ErrorType.Default);
        public void SetError(Control c, string text, ErrorType type)
        {
            errors[c] = text ?? "";
            provider.SetError(c, text ?? "");
        }
        public string GetError(Control c) => errors.TryGetValue(c, out var s) ? s : "";
        public void ClearErrors() { foreach (var c in new List<Control>(errors.Keys)) provider.SetError(c, ""); errors.Clear(); }
        public void SetIconAlignment(Control c, ErrorIconAlignment a) => provider.SetIconAlignment(c, a);
        public void BeginInit() { }
        public void EndInit() { }
        protected override void Dispose(bool disposing) { if (disposing) provider.Dispose(); base.Dispose(disposing); }
    }
}
