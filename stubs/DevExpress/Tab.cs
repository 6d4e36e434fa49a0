// Stand-in for DevExpress.XtraTab of the DevExpress WinForms suite: a tab control drawn by itself on
// WinForms (headers along the top, the selected page below), with the view-info/registrator/painter
// hooks that the code extends (PaintStyleCollection.DefaultPaintStyles, SkinTabControlViewInfo,
// SkinTabPagePainter).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraTab.Drawing;
using DevExpress.XtraTab.Registrator;
using DevExpress.XtraTab.ViewInfo;

namespace DevExpress.XtraTab
{
    public enum TabHeaderLocation { Top, Bottom, Left, Right }
    public enum TabPageImagePosition { Near, Far, Center, None }
    public enum ClosePageButtonShowMode { Default, InActiveTabPageHeader, InAllTabPageHeaders, InActiveTabPageAndTabControlHeader, InTabControlHeader, InAllTabPagesAndTabControlHeader, InActiveTabPageHeaderAndOnMouseHover }

    /// <summary>What a view info and its painters see of a tab control.</summary>
    public interface IXtraTab
    {
        UserLookAndFeel LookAndFeel { get; }
        Control OwnerControl { get; }
        Rectangle Bounds { get; }
    }

    public class PageAppearance
    {
        public AppearanceObject Header { get; } = new AppearanceObject();
        public AppearanceObject HeaderActive { get; } = new AppearanceObject();
        public AppearanceObject HeaderHotTracked { get; } = new AppearanceObject();
        public AppearanceObject HeaderDisabled { get; } = new AppearanceObject();
        public AppearanceObject PageClient { get; } = new AppearanceObject();
    }

    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page) { PrevPage = prevPage; Page = page; }
        public XtraTabPage PrevPage { get; }
        public XtraTabPage Page { get; }
    }
    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);

    public class TabPageChangingEventArgs : TabPageChangedEventArgs
    {
        public TabPageChangingEventArgs(XtraTabPage prevPage, XtraTabPage page) : base(prevPage, page) { }
        public bool Cancel { get; set; }
    }
    public delegate void TabPageChangingEventHandler(object sender, TabPageChangingEventArgs e);

    public class TabPageCancelEventArgs : CancelEventArgs
    {
        public TabPageCancelEventArgs(XtraTabPage page) { Page = page; }
        public XtraTabPage Page { get; }
    }

    /// <summary>One page: a panel shown while it is the selected page; PageVisible hides its header.</summary>
    [ToolboxItem(false)]
    public class XtraTabPage : Panel
    {
        bool pageVisible = true, pageEnabled = true;
        public XtraTabPage() { Visible = false; Appearance.PageClient.Changed += (s, e) => { if (!Appearance.PageClient.BackColor.IsEmpty) BackColor = Appearance.PageClient.BackColor; }; }
        public XtraTabControl TabControl => Parent as XtraTabControl;
        public PageAppearance Appearance { get; } = new PageAppearance();
        public bool PageVisible { get => pageVisible; set { if (pageVisible == value) return; pageVisible = value; TabControl?.OnPagesChanged(this); } }
        public bool PageEnabled { get => pageEnabled; set { pageEnabled = value; TabControl?.Invalidate(); } }
        public Image Image { get; set; }
        public int ImageIndex { get; set; } = -1;
        public string Tooltip { get; set; }
        public string TooltipTitle { get; set; }
        public int TabPageWidth { get; set; }
        public DefaultBoolean ShowCloseButton { get; set; } = DefaultBoolean.Default;
        public override string Text { get => base.Text; set { base.Text = value; TabControl?.Invalidate(); } }
        internal Rectangle HeaderBounds;
    }

    public class XtraTabPageCollection : System.Collections.ObjectModel.Collection<XtraTabPage>
    {
        readonly XtraTabControl owner;
        internal XtraTabPageCollection(XtraTabControl owner) { this.owner = owner; }
        protected override void InsertItem(int index, XtraTabPage page) { base.InsertItem(index, page); owner.AttachPage(page); }
        protected override void RemoveItem(int index) { var p = this[index]; base.RemoveItem(index); owner.DetachPage(p); }
        protected override void ClearItems() { var l = new List<XtraTabPage>(this); base.ClearItems(); foreach (var p in l) owner.DetachPage(p); }
        public void AddRange(XtraTabPage[] pages) { foreach (var p in pages) Add(p); }
        public XtraTabPage Add(string text) { var p = new XtraTabPage { Text = text }; Add(p); return p; }
        public XtraTabPage this[string name] { get { foreach (var p in this) if (p.Name == name) return p; return null; } }
    }

    /// <summary>The tab control: header strip drawn with the registered view's painters; the selected page fills the client bounds.</summary>
    public class XtraTabControl : Control, IXtraTab, ISupportInitialize
    {
        XtraTabPage selected;
        int init;
        BaseTabControlViewInfo viewInfo;
        XtraTabPage hot;
        public XtraTabControl()
        {
            TabPages = new XtraTabPageCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            Size = new Size(300, 200);
            Appearance.Changed += (s, e) => Invalidate();
            LookAndFeel.StyleChanged += (s, e) => { viewInfo = null; LayoutPages(); };
        }
        public XtraTabPageCollection TabPages { get; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public PageAppearance AppearancePage { get; } = new PageAppearance();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public Control OwnerControl => this;
        public string PaintStyleName { get; set; } = "Default";
        public DefaultBoolean ShowTabHeader { get => showHeader; set { showHeader = value; LayoutPages(); } }
        DefaultBoolean showHeader = DefaultBoolean.Default;
        public TabHeaderLocation HeaderLocation { get; set; }
        public DefaultBoolean MultiLine { get; set; } = DefaultBoolean.Default;
        public int TabPageWidth { get; set; }
        public object Images { get; set; }
        public ClosePageButtonShowMode ClosePageButtonShowMode { get; set; }
        public XtraEditors.Controls.BorderStyles BorderStyle { get; set; }
        public XtraEditors.Controls.BorderStyles BorderStylePage { get; set; }
        public DefaultBoolean ShowHeaderFocus { get; set; } = DefaultBoolean.Default;
        public event TabPageChangedEventHandler SelectedPageChanged;
        public event TabPageChangingEventHandler SelectedPageChanging;
        public event EventHandler CloseButtonClick;
        public event TabPageCancelEventArgsHandler Selecting;

        public XtraTabPage SelectedTabPage
        {
            get => selected;
            set
            {
                if (value == selected || (value != null && !TabPages.Contains(value))) return;
                var prev = selected;
                // While the designer initialises the control (BeginInit/EndInit) no events are raised.
                if (init > 0) { selected = value; return; }
                var ch = new TabPageChangingEventArgs(prev, value);
                SelectedPageChanging?.Invoke(this, ch);
                if (ch.Cancel) return;
                selected = value;
                LayoutPages();
                SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(prev, value));
            }
        }
        public int SelectedTabPageIndex
        {
            get => selected == null ? -1 : TabPages.IndexOf(selected);
            set => SelectedTabPage = value >= 0 && value < TabPages.Count ? TabPages[value] : null;
        }

        internal void AttachPage(XtraTabPage p)
        {
            if (p.Parent != this) Controls.Add(p);
            if (selected == null && p.PageVisible) { selected = p; }
            LayoutPages();
        }
        internal void DetachPage(XtraTabPage p)
        {
            Controls.Remove(p);
            if (selected == p) SelectFirstVisible();
            LayoutPages();
        }
        internal void OnPagesChanged(XtraTabPage p)
        {
            if (p == selected && !p.PageVisible) SelectFirstVisible();
            else if (selected == null && p.PageVisible) SelectedTabPage = p;
            LayoutPages();
        }
        void SelectFirstVisible()
        {
            XtraTabPage next = null;
            foreach (var x in TabPages) if (x.PageVisible) { next = x; break; }
            var prev = selected; selected = null;
            SelectedTabPage = next;
            if (selected == null && prev != null) SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(prev, null));
        }
        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is XtraTabPage p && !TabPages.Contains(p)) TabPages.Add(p);
        }

        /// <summary>The view info of the registered paint style (the last registered for the name).</summary>
        public BaseTabControlViewInfo ViewInfo => viewInfo ?? (viewInfo = PaintStyleCollection.DefaultPaintStyles.GetView(PaintStyleName == "Default" ? "Skin" : PaintStyleName).CreateViewInfo(this));

        int HeaderHeight => ShowTabHeader == DefaultBoolean.False ? 0 : Font.Height + 10;

        /// <summary>Header rectangles and the selected page's bounds.</summary>
        void LayoutPages()
        {
            if (init > 0 || IsDisposed) return;
            int x = 2;
            using (var g = CreateGraphics())
                foreach (var p in TabPages)
                {
                    if (!p.PageVisible) { p.HeaderBounds = Rectangle.Empty; continue; }
                    int w = p.TabPageWidth > 0 ? p.TabPageWidth : TabPageWidth > 0 ? TabPageWidth : TextRenderer.MeasureText(g, p.Text, Font).Width + 16 + (HeaderImage(p) != null ? 18 : 0);
                    p.HeaderBounds = new Rectangle(x, 2, w, HeaderHeight - 2);
                    x += w;
                }
            Rectangle client;
            using (var g = CreateGraphics())
                client = ViewInfo.CalcClientBoundsCore(g, new Rectangle(0, HeaderHeight, Width, Math.Max(0, Height - HeaderHeight)));
            foreach (var p in TabPages)
            {
                bool show = p == selected;
                if (show) p.Bounds = new Rectangle(client.X + 1, client.Y + 1, Math.Max(0, client.Width - 2), Math.Max(0, client.Height - 2));
                p.Visible = show;
            }
            Invalidate();
        }
        Image HeaderImage(XtraTabPage p) => p.Image ?? ImageCollection.GetImage(Images, p.ImageIndex);

        protected override void OnResize(EventArgs e) { base.OnResize(e); LayoutPages(); }
        // A new paint style registered for the default look and feel takes effect on its change.
        void DefaultStyleChanged(object sender, EventArgs e) { viewInfo = null; LayoutPages(); }
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); UserLookAndFeel.DefaultStyleChanged += DefaultStyleChanged; viewInfo = null; LayoutPages(); }
        protected override void OnHandleDestroyed(EventArgs e) { UserLookAndFeel.DefaultStyleChanged -= DefaultStyleChanged; base.OnHandleDestroyed(e); }
        bool laying;
        /// <summary>A page moved or sized by other code (a designer) is put back into the client bounds.</summary>
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (laying) return;
            laying = true;
            try { LayoutPages(); } finally { laying = false; }
        }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); LayoutPages(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var skin = Skins.SkinManager.Default.GetSkin(LookAndFeel.SkinName);
            using (var cache = new GraphicsCache(e.Graphics))
            {
                var back = Appearance.BackColor.IsEmpty ? BackColor : Appearance.BackColor;
                e.Graphics.Clear(back);
                if (ShowTabHeader == DefaultBoolean.False) return;
                var painter = ViewInfo.PagePainter;
                foreach (var p in TabPages)
                {
                    if (!p.PageVisible) continue;
                    var st = p == selected ? ObjectState.Selected : p == hot ? ObjectState.Hot : ObjectState.Normal;
                    var info = new SkinTabPageObjectInfo(cache, p, p.HeaderBounds, st);
                    info.Appearance.Assign(p == selected && !p.Appearance.HeaderActive.BackColor.IsEmpty ? p.Appearance.HeaderActive : p.Appearance.Header);
                    if (info.Appearance.BackColor.IsEmpty) info.Appearance.BackColor = p == selected ? skin.BackColor : ControlPaint.Light(skin.ButtonColor);
                    if (info.Appearance.Font == null) info.Appearance.Font = Font;
                    info.Image = HeaderImage(p);
                    painter.DrawObject(info);
                }
                e.Graphics.DrawRectangle(cache.GetPen(skin.BorderColor), 0, HeaderHeight, Width - 1, Height - HeaderHeight - 1);
            }
        }
        XtraTabPage PageAt(Point pt) { foreach (var p in TabPages) if (p.PageVisible && p.HeaderBounds.Contains(pt)) return p; return null; }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            var p = PageAt(e.Location);
            if (p != null && p.PageEnabled && e.Button == MouseButtons.Left) { SelectedTabPage = p; Focus(); }
        }
        protected override void OnMouseMove(MouseEventArgs e) { base.OnMouseMove(e); var p = PageAt(e.Location); if (p != hot) { hot = p; Invalidate(); } }
        protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); if (hot != null) { hot = null; Invalidate(); } }
        protected override bool IsInputKey(Keys k) => k == Keys.Left || k == Keys.Right || base.IsInputKey(k);
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            int step = e.KeyCode == Keys.Right || (e.Control && e.KeyCode == Keys.Tab && !e.Shift) ? 1 : e.KeyCode == Keys.Left ? -1 : 0;
            if (step == 0 || TabPages.Count == 0) return;
            int i = SelectedTabPageIndex;
            for (int n = 0; n < TabPages.Count; n++) { i = (i + step + TabPages.Count) % TabPages.Count; if (TabPages[i].PageVisible && TabPages[i].PageEnabled) { SelectedTabPageIndex = i; break; } }
        }
        public void BeginInit() => init++;
        public void EndInit() { if (init > 0) init--; LayoutPages(); }
        public void BeginUpdate() => init++;
        public void EndUpdate() => EndInit();
        public void MakePageVisible(XtraTabPage p) { }
    }
    public delegate void TabPageCancelEventArgsHandler(object sender, TabPageCancelEventArgs e);
}

namespace DevExpress.XtraTab.ViewInfo
{
    /// <summary>Layout of a tab control for one paint style.</summary>
    public class BaseTabControlViewInfo
    {
        public BaseTabControlViewInfo(IXtraTab tabControl) { TabControl = tabControl; }
        public IXtraTab TabControl { get; }
        public virtual BaseTabPagePainter PagePainter => new SkinTabPagePainter();
        protected virtual Rectangle CalcClientBounds(Graphics g, Rectangle bounds) => bounds;
        internal Rectangle CalcClientBoundsCore(Graphics g, Rectangle bounds) => CalcClientBounds(g, bounds);
    }

    public class SkinTabControlViewInfo : BaseTabControlViewInfo
    {
        // The page painter (the code may replace it through reflection by this field name).
        private SkinTabPagePainter pagePainter = new SkinTabPagePainter();
        public SkinTabControlViewInfo(IXtraTab tabControl) : base(tabControl) { }
        public override BaseTabPagePainter PagePainter => pagePainter;
        /// <summary>The skin element of the page area (its content margins shape the client bounds).</summary>
        public Skins.SkinElement SkinPane => paneElement ?? (paneElement = Skins.TabSkins.GetSkin(TabControl.LookAndFeel)[Skins.TabSkins.SkinTabPane]);
        Skins.SkinElement paneElement;
        protected override Rectangle CalcClientBounds(Graphics g, Rectangle bounds)
        {
            var m = SkinPane.ContentMargins;
            return new Rectangle(bounds.X + m.Left, bounds.Y + m.Top, bounds.Width - m.Left - m.Right, bounds.Height - m.Top - m.Bottom);
        }
    }
}

namespace DevExpress.XtraTab.Drawing
{
    public class BaseTabPagePainter
    {
        public void DrawObject(ObjectInfoArgs e) => DrawTab(e);
        protected virtual void DrawTab(ObjectInfoArgs e) { }
    }

    /// <summary>What a page painter draws: one page header.</summary>
    public class SkinTabPageObjectInfo : StyleObjectInfoArgs
    {
        public SkinTabPageObjectInfo(GraphicsCache cache, XtraTabPage page, Rectangle bounds, ObjectState state) : base(cache, bounds, new AppearanceObject(), state) { Page = page; }
        public XtraTabPage Page { get; }
        public Image Image { get; set; }
    }

    /// <summary>Draws a page header: rounded box, image, caption.</summary>
    public class SkinTabPagePainter : BaseTabPagePainter
    {
        protected override void DrawTab(ObjectInfoArgs e)
        {
            var info = e as SkinTabPageObjectInfo;
            var a = info?.Appearance ?? new AppearanceObject();
            var r = e.Bounds;
            if (r.Width <= 0 || r.Height <= 0) return;
            using (var path = new GraphicsPath())
            {
                int d = 6;
                path.AddArc(r.X, r.Y, d, d, 180, 90);
                path.AddArc(r.Right - d - 1, r.Y, d, d, 270, 90);
                path.AddLine(r.Right - 1, r.Bottom, r.X, r.Bottom);
                path.CloseFigure();
                e.Graphics.FillPath(e.Cache.GetSolidBrush(a.BackColor.IsEmpty ? SystemColors.Control : a.BackColor), path);
                e.Graphics.DrawPath(e.Cache.GetPen(a.BorderColor.IsEmpty ? (info?.Page?.TabControl != null ? Skins.SkinManager.Default.GetSkin(info.Page.TabControl.LookAndFeel.SkinName).BorderColor : SystemColors.ControlDark) : a.BorderColor), path);
            }
            int x = r.X + 8;
            if (info?.Image != null) { e.Graphics.DrawImage(info.Image, x, r.Y + (r.Height - 16) / 2, 16, 16); x += 18; }
            var font = a.Font ?? Control.DefaultFont;
            if (e.State == ObjectState.Selected) font = new Font(font, FontStyle.Bold);
            TextRenderer.DrawText(e.Graphics, info?.Page?.Text ?? "", font, new Rectangle(x, r.Y, r.Right - x - 2, r.Height),
                a.ForeColor.IsEmpty ? SystemColors.ControlText : a.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }
    }
}

namespace DevExpress.XtraTab.Painting { }

namespace DevExpress.XtraTab.Registrator
{
    /// <summary>Makes the view info of one paint style (ViewName).</summary>
    public class BaseViewInfoRegistrator
    {
        public virtual string ViewName => "Default";
        public virtual BaseTabControlViewInfo CreateViewInfo(IXtraTab tabControl) => new BaseTabControlViewInfo(tabControl);
    }
    public class SkinViewInfoRegistrator : BaseViewInfoRegistrator
    {
        public SkinViewInfoRegistrator() { }
        public override string ViewName => "Skin";
        public override BaseTabControlViewInfo CreateViewInfo(IXtraTab tabControl) => new SkinTabControlViewInfo(tabControl);
    }

    /// <summary>The registered paint styles; the last one registered under a name is used.</summary>
    public class PaintStyleCollection : List<BaseViewInfoRegistrator>
    {
        public static PaintStyleCollection DefaultPaintStyles { get; } = new PaintStyleCollection { new SkinViewInfoRegistrator() };
        public BaseViewInfoRegistrator this[string name] => FindLast(r => string.Equals(r.ViewName, name, StringComparison.OrdinalIgnoreCase));
        internal BaseViewInfoRegistrator GetView(string name) => this[name] ?? this["Skin"] ?? new SkinViewInfoRegistrator();
    }
}
