// Stand-in for DevExpress.XtraNavBar of the DevExpress WinForms suite: a navigation bar drawn on a
// WinForms control — groups (caption bars that expand/collapse) with their item links (image and
// caption); clicking a link raises the item's and the control's LinkClicked.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraNavBar
{
    public enum NavBarGroupStyle { Default, SmallIconsText, LargeIconsText, SmallIconsList, LargeIconsList, ControlContainer }
    public enum NavBarViewKind { Default, ExplorerBar, NavigationPane, SideBar }
    public enum NavBarHitTest { None, Group, GroupCaption, GroupCaptionButton, Link, LinkCaption, LinkImage, UpButton, DownButton, ContentButton, ExpandButton }
    [Flags] public enum NavBarDragDrop { None = 0, Default = 1, AllowDrag = 2, AllowDrop = 4, AllowOuterDrop = 8 }

    public class NavElementImageOptions
    {
        internal Action Changed;
        int small = -1, large = -1; Image si, li;
        public int SmallImageIndex { get => small; set { small = value; Changed?.Invoke(); } }
        public int LargeImageIndex { get => large; set { large = value; Changed?.Invoke(); } }
        public Image SmallImage { get => si; set { si = value; Changed?.Invoke(); } }
        public Image LargeImage { get => li; set { li = value; Changed?.Invoke(); } }
    }

    /// <summary>Base of groups and items: caption, tag, images.</summary>
    public class NavElement : Component
    {
        string caption = "";
        public NavElement() { ImageOptions.Changed = Changed; Appearance.Changed += (s, e) => Changed(); }
        public NavBarControl NavBar { get; internal set; }
        public string Caption { get => caption; set { caption = value ?? ""; Changed(); } }
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public bool Visible { get => visible; set { visible = value; Changed(); } }
        bool visible = true;
        public DefaultBoolean AllowHtmlString { get; set; } = DefaultBoolean.Default;
        public NavElementImageOptions ImageOptions { get; } = new NavElementImageOptions();
        public int SmallImageIndex { get => ImageOptions.SmallImageIndex; set => ImageOptions.SmallImageIndex = value; }
        public int LargeImageIndex { get => ImageOptions.LargeImageIndex; set => ImageOptions.LargeImageIndex = value; }
        public Image SmallImage { get => ImageOptions.SmallImage; set => ImageOptions.SmallImage = value; }
        public Image LargeImage { get => ImageOptions.LargeImage; set => ImageOptions.LargeImage = value; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHotTracked { get; } = new AppearanceObject();
        public AppearanceObject AppearancePressed { get; } = new AppearanceObject();
        protected void Changed() => NavBar?.LayoutChanged();
        public override string ToString() => Caption;
    }

    public class NavBarItem : NavElement
    {
        public NavBarItem() { }
        public NavBarItem(string caption) { Caption = caption; }
        public bool Enabled { get; set; } = true;
        public bool CanDrag { get; set; } = true;
        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarLinkEventHandler LinkPressed;
        internal void RaiseLinkClicked(NavBarLinkEventArgs e) => LinkClicked?.Invoke(this, e);
        internal void RaiseLinkPressed(NavBarLinkEventArgs e) => LinkPressed?.Invoke(this, e);
        /// <summary>Disposing an item takes its links out of every group.</summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && NavBar != null)
            {
                foreach (var g in NavBar.Groups) g.ItemLinks.RemoveAll(l => l.Item == this);
                NavBar.Items.Remove(this);
                NavBar.LayoutChanged();
            }
            base.Dispose(disposing);
        }
    }

    public class NavBarSeparatorItem : NavBarItem { }

    /// <summary>An item's place in a group.</summary>
    public class NavBarItemLink
    {
        public NavBarItemLink(NavBarItem item) { Item = item; }
        public NavBarItem Item { get; }
        public NavBarGroup Group { get; internal set; }
        public string Caption => Item.Caption;
        public bool Visible => Item.Visible;
        public bool Enabled => Item.Enabled;
        public NavBarControl NavBar => Group?.NavBar;
        internal Rectangle Bounds, ImageBounds;
        public void PerformClick() => NavBar?.ClickLink(this);
    }

    public class NavBarItemLinkCollection : List<NavBarItemLink>
    {
        readonly NavBarGroup owner;
        internal NavBarItemLinkCollection(NavBarGroup owner) { this.owner = owner; }
        public NavBarItemLink Add(NavBarItem item) { var l = new NavBarItemLink(item); Add(l); return l; }
        public new void Add(NavBarItemLink l)
        {
            l.Group = owner; base.Add(l);
            if (owner.NavBar != null && l.Item.NavBar == null) { l.Item.NavBar = owner.NavBar; if (!owner.NavBar.Items.Contains(l.Item)) owner.NavBar.Items.Add(l.Item); }
            owner.NavBar?.LayoutChanged();
        }
        public void AddRange(NavBarItemLink[] links) { foreach (var l in links) Add(l); }
        public new void Remove(NavBarItemLink l) { base.Remove(l); owner.NavBar?.LayoutChanged(); }
        public new void RemoveAt(int i) { base.RemoveAt(i); owner.NavBar?.LayoutChanged(); }
        public new void Clear() { base.Clear(); owner.NavBar?.LayoutChanged(); }
    }

    public class NavBarGroup : NavElement
    {
        bool expanded;
        NavBarItemLink selected;
        public NavBarGroup() { ItemLinks = new NavBarItemLinkCollection(this); }
        public NavBarGroup(string caption) : this() { Caption = caption; }
        public NavBarItemLinkCollection ItemLinks { get; }
        public bool Expanded { get => expanded; set { if (expanded == value) return; expanded = value; Changed(); NavBar?.RaiseGroupExpandedChanged(this); } }
        public NavBarGroupStyle GroupStyle { get; set; }
        public bool GroupCaptionUseImage { get; set; }
        public int TopVisibleLinkIndex { get; set; }
        public AppearanceObject AppearanceBackground { get; } = new AppearanceObject();
        public NavBarItemLink SelectedLink { get => selected; set { selected = value; NavBar?.Invalidate(); } }
        public NavBarItemLink SelectedLinkIndexLink => selected;
        public int SelectedLinkIndex { get => selected == null ? -1 : ItemLinks.IndexOf(selected); set => SelectedLink = value >= 0 && value < ItemLinks.Count ? ItemLinks[value] : null; }
        public NavBarItemLink AddItem() { var i = new NavBarItem(); NavBar?.Items.Add(i); return ItemLinks.Add(i); }
        internal Rectangle CaptionBounds;
    }

    public class NavBarGroupCollection : List<NavBarGroup>
    {
        readonly NavBarControl owner;
        internal NavBarGroupCollection(NavBarControl owner) { this.owner = owner; }
        public new void Add(NavBarGroup g) { base.Add(g); owner.Attach(g); }
        public NavBarGroup Add() { var g = new NavBarGroup(); Add(g); return g; }
        public void AddRange(NavBarGroup[] groups) { foreach (var g in groups) Add(g); }
        public NavBarGroup this[string caption] => Find(g => g.Caption == caption || g.Name == caption);
        public new void Clear() { base.Clear(); owner.LayoutChanged(); }
        public new bool Remove(NavBarGroup g) { bool r = base.Remove(g); owner.LayoutChanged(); return r; }
    }

    public class NavBarItemCollection : List<NavBarItem>
    {
        readonly NavBarControl owner;
        internal NavBarItemCollection(NavBarControl owner) { this.owner = owner; }
        public new void Add(NavBarItem i) { if (Contains(i)) return; base.Add(i); i.NavBar = owner; }
        public NavBarItem Add() { var i = new NavBarItem(); Add(i); return i; }
        public NavBarItem Add(string caption) { var i = new NavBarItem(caption); Add(i); return i; }
        public void AddRange(NavBarItem[] items) { foreach (var i in items) Add(i); }
        public NavBarItem this[string caption] => Find(i => i.Caption == caption || i.Name == caption);
    }

    public class NavBarLinkEventArgs : EventArgs
    {
        public NavBarLinkEventArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; }
    }
    public delegate void NavBarLinkEventHandler(object sender, NavBarLinkEventArgs e);

    public class NavBarGroupEventArgs : EventArgs
    {
        public NavBarGroupEventArgs(NavBarGroup group) { Group = group; }
        public NavBarGroup Group { get; }
    }
    public delegate void NavBarGroupEventHandler(object sender, NavBarGroupEventArgs e);

    public class NavBarHitInfo
    {
        public NavBarHitInfo(NavBarControl navBar) { NavBar = navBar; }
        public NavBarControl NavBar { get; }
        public NavBarHitTest HitTest { get; internal set; }
        public NavBarItemLink Link { get; internal set; }
        public NavBarGroup Group { get; internal set; }
        public Point HitPoint { get; internal set; }
        public bool InLink => Link != null;
        public bool InGroup => Group != null;
        public bool InGroupCaption => HitTest == NavBarHitTest.GroupCaption;
    }

    public class OptionsNavPane
    {
        public int ExpandedWidth { get; set; }
        public bool ShowExpandButton { get; set; } = true;
        public bool ShowOverflowPanel { get; set; } = true;
        public NavPaneState NavPaneState { get; set; }
    }
    public enum NavPaneState { Expanded, Collapsed }

    public class NavBarAppearances
    {
        public AppearanceObject Background { get; } = new AppearanceObject();
        public AppearanceObject GroupHeader { get; } = new AppearanceObject();
        public AppearanceObject GroupHeaderActive { get; } = new AppearanceObject();
        public AppearanceObject Item { get; } = new AppearanceObject();
        public AppearanceObject ItemHotTracked { get; } = new AppearanceObject();
        public AppearanceObject ItemPressed { get; } = new AppearanceObject();
        public AppearanceObject GroupBackground { get; } = new AppearanceObject();
    }

    /// <summary>The navigation bar.</summary>
    public class NavBarControl : Control, ISupportInitialize
    {
        NavBarGroup activeGroup; int init; NavBarItemLink hot;
        bool scrollShown; // the scroll bar wanted; scroll.Visible reads false while the form is not shown yet
        readonly VScrollBar scroll = new VScrollBar { Dock = DockStyle.Right, Visible = false };
        public NavBarControl()
        {
            Groups = new NavBarGroupCollection(this);
            Items = new NavBarItemCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            scroll.ValueChanged += (s, e) => LayoutChanged();
            Controls.Add(scroll);
            Size = new Size(140, 300);
        }
        public NavBarGroupCollection Groups { get; }
        public NavBarItemCollection Items { get; }
        public object SmallImages { get; set; }
        public object LargeImages { get => large; set { large = value; LayoutChanged(); } }
        object large;
        public NavBarGroup ActiveGroup
        {
            get => activeGroup ?? (Groups.Count > 0 ? Groups[0] : null);
            set { if (activeGroup == value) return; activeGroup = value; if (value != null && !value.Expanded && IsNavPane) value.Expanded = true; LayoutChanged(); ActiveGroupChanged?.Invoke(this, new NavBarGroupEventArgs(value)); }
        }
        public bool HideGroupCaptions { get; set; }
        public BorderStyles BorderStyle { get; set; }
        public string ContentButtonHint { get; set; }
        public NavBarViewKind PaintStyleKind { get; set; }
        public object View { get; set; }
        public NavBarDragDrop DragDropFlags { get; set; }
        public OptionsNavPane OptionsNavPane { get; } = new OptionsNavPane();
        public NavBarAppearances Appearance { get; } = new NavBarAppearances();
        public Utils.ToolTipController ToolTipController { get; set; }
        public LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new LookAndFeel.UserLookAndFeel(null);
        public bool ShowGroupHint { get; set; }
        public bool ShowLinkHint { get; set; }
        public bool SkinExplorerBarViewScrollStyle { get; set; }
        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarLinkEventHandler LinkPressed;
        public event NavBarGroupEventHandler ActiveGroupChanged;
        public event NavBarGroupEventHandler GroupExpanded;
        public event NavBarGroupEventHandler GroupCollapsed;
        bool IsNavPane => PaintStyleKind == NavBarViewKind.NavigationPane;

        internal void Attach(NavBarGroup g)
        {
            g.NavBar = this;
            foreach (var l in g.ItemLinks) { l.Group = g; Items.Add(l.Item); }
            LayoutChanged();
        }
        internal void RaiseGroupExpandedChanged(NavBarGroup g) { if (g.Expanded) GroupExpanded?.Invoke(this, new NavBarGroupEventArgs(g)); else GroupCollapsed?.Invoke(this, new NavBarGroupEventArgs(g)); }

        int CaptionHeight => Font.Height + 10;
        bool Large(NavBarGroup g) => g.GroupStyle == NavBarGroupStyle.LargeIconsText || g.GroupStyle == NavBarGroupStyle.LargeIconsList;
        int LinkHeight(NavBarGroup g) => Large(g) ? Math.Max(32, LargeSize.Height) + Font.Height + 8 : Math.Max(16, Font.Height) + 8;
        Size LargeSize => LargeImages is ImageCollection ic ? ic.ImageSize : LargeImages is ImageList il ? il.ImageSize : new Size(32, 32);
        IEnumerable<NavBarGroup> ShownGroups() { foreach (var g in Groups) if (g.Visible && (!IsNavPane || g == ActiveGroup)) yield return g; }

        /// <summary>Lays out caption bars and links top to bottom, then repaints.</summary>
        internal void LayoutChanged()
        {
            if (init > 0) return;
            int y = -(scrollShown ? scroll.Value : 0);
            int w = Width - (scrollShown ? scroll.Width : 0);
            foreach (var g in ShownGroups())
            {
                if (!HideGroupCaptions) { g.CaptionBounds = new Rectangle(0, y, w, CaptionHeight); y += CaptionHeight; }
                else g.CaptionBounds = Rectangle.Empty;
                bool open = g.Expanded || HideGroupCaptions;
                foreach (var l in g.ItemLinks)
                {
                    if (!open || !l.Visible) { l.Bounds = Rectangle.Empty; continue; }
                    int h = LinkHeight(g);
                    l.Bounds = new Rectangle(0, y, w, h);
                    l.ImageBounds = Large(g) ? new Rectangle((w - LargeSize.Width) / 2, y + 4, LargeSize.Width, LargeSize.Height) : new Rectangle(8, y + (h - 16) / 2, 16, 16);
                    y += h;
                }
            }
            int total = y + (scrollShown ? scroll.Value : 0);
            bool need = total > Height;
            if (need != scrollShown) { scrollShown = need; scroll.Visible = need; LayoutChanged(); return; }
            if (need) { scroll.Maximum = total; scroll.LargeChange = Math.Max(1, Height); }
            Invalidate();
        }
        protected override void OnResize(EventArgs e) { base.OnResize(e); LayoutChanged(); }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); LayoutChanged(); }

        Image LinkImage(NavBarItemLink l)
        {
            var i = l.Item;
            if (Large(l.Group)) return i.LargeImage ?? ImageCollection.GetImage(LargeImages, i.LargeImageIndex) ?? ImageCollection.GetImage(SmallImages, i.SmallImageIndex);
            return i.SmallImage ?? ImageCollection.GetImage(SmallImages, i.SmallImageIndex);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var skin = Skins.SkinManager.Default.GetSkin(LookAndFeel.SkinName);
            var back = Appearance.Background.BackColor.IsEmpty ? skin.BackColor : Appearance.Background.BackColor;
            e.Graphics.Clear(back);
            foreach (var g in ShownGroups())
            {
                if (!g.CaptionBounds.IsEmpty)
                {
                    var r = g.CaptionBounds;
                    using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(r, ControlPaint.Light(skin.ButtonColor), skin.ButtonColor, 90f)) e.Graphics.FillRectangle(b, r);
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
                    int x = 6;
                    var gi = g.SmallImage ?? ImageCollection.GetImage(SmallImages, g.SmallImageIndex);
                    if (gi != null) { e.Graphics.DrawImage(gi, x, r.Y + (r.Height - 16) / 2, 16, 16); x += 20; }
                    var f = Appearance.GroupHeader.Font ?? new Font(Font, FontStyle.Bold);
                    TextRenderer.DrawText(e.Graphics, XtraEditors.HtmlText.Strip(g.Caption), f, new Rectangle(x, r.Y, r.Width - x - 20, r.Height), SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                    TextRenderer.DrawText(e.Graphics, g.Expanded ? "▲" : "▼", Font, new Rectangle(r.Right - 20, r.Y, 16, r.Height), SystemColors.ControlDark, TextFormatFlags.VerticalCenter);
                }
                foreach (var l in g.ItemLinks)
                {
                    if (l.Bounds.IsEmpty) continue;
                    var r = l.Bounds;
                    if (l == g.SelectedLink || l == hot)
                        using (var b = new SolidBrush(l == g.SelectedLink ? ControlPaint.Light(SystemColors.Highlight, 1.2f) : ControlPaint.LightLight(skin.ButtonColor))) e.Graphics.FillRectangle(b, Rectangle.Inflate(r, -2, -1));
                    var img = LinkImage(l);
                    if (img != null) e.Graphics.DrawImage(img, l.ImageBounds);
                    var color = !l.Enabled ? SystemColors.GrayText : l == hot ? Color.FromArgb(0, 70, 160) : (Appearance.Item.ForeColor.IsEmpty ? SystemColors.ControlText : Appearance.Item.ForeColor);
                    var font = Appearance.Item.Font ?? Font;
                    if (Large(g))
                        TextRenderer.DrawText(e.Graphics, l.Caption, font, new Rectangle(r.X, l.ImageBounds.Bottom + 2, r.Width, font.Height + 2), color, TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis);
                    else
                        TextRenderer.DrawText(e.Graphics, l.Caption, font, new Rectangle(l.ImageBounds.Right + 6, r.Y, r.Width - l.ImageBounds.Right - 8, r.Height), color, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
                }
            }
            base.OnPaint(e);
        }

        public NavBarHitInfo CalcHitInfo(Point pt)
        {
            var hi = new NavBarHitInfo(this) { HitPoint = pt };
            foreach (var g in ShownGroups())
            {
                if (g.CaptionBounds.Contains(pt)) { hi.Group = g; hi.HitTest = NavBarHitTest.GroupCaption; return hi; }
                foreach (var l in g.ItemLinks)
                    if (!l.Bounds.IsEmpty && l.Bounds.Contains(pt))
                    {
                        hi.Group = g; hi.Link = l;
                        hi.HitTest = l.ImageBounds.Contains(pt) ? NavBarHitTest.LinkImage : NavBarHitTest.LinkCaption;
                        return hi;
                    }
            }
            return hi;
        }

        internal void ClickLink(NavBarItemLink l)
        {
            if (!l.Enabled) return;
            l.Group.SelectedLink = l;
            var e = new NavBarLinkEventArgs(l);
            l.Item.RaiseLinkPressed(e); LinkPressed?.Invoke(this, e);
            l.Item.RaiseLinkClicked(e); LinkClicked?.Invoke(this, e);
        }
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left) return;
            var hi = CalcHitInfo(e.Location);
            if (hi.InLink) ClickLink(hi.Link);
            else if (hi.InGroupCaption) { ActiveGroup = hi.Group; hi.Group.Expanded = !hi.Group.Expanded || IsNavPane; }
        }
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var l = CalcHitInfo(e.Location).Link;
            Cursor = l != null ? Cursors.Hand : Cursors.Default;
            if (l != hot) { hot = l; Invalidate(); }
        }
        protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); if (hot != null) { hot = null; Invalidate(); } }
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (scroll.Visible) scroll.Value = Math.Max(0, Math.Min(scroll.Maximum - scroll.LargeChange + 1, scroll.Value - e.Delta / 4));
        }
        public void BeginInit() => init++;
        public void EndInit() { if (init > 0) init--; LayoutChanged(); }
        public void BeginUpdate() => init++;
        public void EndUpdate() => EndInit();
        public void ResetStyles() { }
    }
}

namespace DevExpress.XtraNavBar.ViewInfo
{
    public class BaseViewInfoRegistrator { public virtual string ViewName => "Default"; }
    public class Office3ViewInfoRegistrator : BaseViewInfoRegistrator { public override string ViewName => "Office3"; }
    public class SkinExplorerBarViewInfoRegistrator : BaseViewInfoRegistrator { public override string ViewName => "SkinExplorerBarView"; }
    public class SkinNavigationPaneViewInfoRegistrator : BaseViewInfoRegistrator { public override string ViewName => "SkinNavigationPane"; }
}
