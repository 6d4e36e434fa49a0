// Stand-in for DevExpress.XtraBars of the DevExpress WinForms suite: BarManager with its items,
// bars (a ToolStrip docked on the form), dock controls and PopupMenu (shown as a WinForms
// ContextMenuStrip; ItemClick raised on the clicked item).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.Utils.Menu
{
    /// <summary>What provides context menus to editors (a BarManager).</summary>
    public interface IDXMenuManager { }
}

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    [Flags] public enum BarCanDockStyle { Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarItemImageOptions
    {
        public Image Image { get; set; }
        public Image LargeImage { get; set; }
        public int ImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
    }

    /// <summary>A command shown as a menu item or bar button; ItemClick is raised when it is clicked.</summary>
    public class BarItem : Component
    {
        public BarItem() { }
        public string Caption { get; set; } = "";
        public string Name { get; set; }
        public int Id { get; set; }
        public bool Enabled { get; set; } = true;
        public BarItemVisibility Visibility { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public BarManager Manager { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public int LargeImageIndex { get => ImageOptions.LargeImageIndex; set => ImageOptions.LargeImageIndex = value; }
        public Image Glyph { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public Image LargeGlyph { get => ImageOptions.LargeImage; set => ImageOptions.LargeImage = value; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject ItemAppearance => Appearance;
        public BarShortcut ItemShortcut { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public event ItemClickEventHandler ItemClick;
        public void PerformClick() => OnClick(null);
        protected internal virtual void OnClick(BarItemLink link)
        {
            if (!Enabled) return;
            var e = new ItemClickEventArgs(this, link);
            ItemClick?.Invoke(this, e);
            Manager?.RaiseItemClick(e);
        }

        /// <summary>The WinForms item that shows this command in a menu or tool strip.</summary>
        internal virtual ToolStripItem CreateToolStripItem(BarItemLink link, bool large)
        {
            var img = ImageOptions.Image ?? ImageCollection.GetImage(Manager?.Images, ImageIndex);
            if (large) img = ImageOptions.LargeImage ?? ImageCollection.GetImage(Manager?.LargeImages, LargeImageIndex) ?? img;
            var t = new ToolStripMenuItem(Caption, img) { Enabled = Enabled, ToolTipText = Hint, Tag = this };
            t.Click += (s, e) => OnClick(link);
            return t;
        }
        public override string ToString() => Caption;
    }

    public class BarShortcut
    {
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
    }

    public class BarButtonItem : BarItem
    {
        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) { Manager = manager; Caption = caption; manager?.Items.Add(this); }
        public BarButtonItem(BarManager manager, string caption, int imageIndex) : this(manager, caption) { ImageIndex = imageIndex; }
        public BarButtonStyle ButtonStyle { get; set; }
        public bool Down { get; set; }
        public bool AllowAllUp { get; set; }
        public PopupMenu DropDownControl { get; set; }
        public bool ActAsDropDown { get; set; }
    }

    public class BarLargeButtonItem : BarButtonItem
    {
        public BarLargeButtonItem() { }
        public BarLargeButtonItem(BarManager manager, string caption) : base(manager, caption) { }
        public int CaptionAlignment { get; set; }
        public bool AllowRightClickInMenu { get; set; } = true;
    }

    public class BarStaticItem : BarItem
    {
        public bool AutoSize { get; set; }
        public int Width { get; set; }
        public StringAlignment TextAlignment { get; set; }
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool large) => new ToolStripLabel(Caption) { Tag = this };
    }

    public class BarSubItem : BarItem
    {
        public List<LinkPersistInfo> LinksPersistInfo { get; } = new List<LinkPersistInfo>();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool large)
        {
            var t = (ToolStripMenuItem)base.CreateToolStripItem(link, large);
            foreach (var l in ItemLinks.Resolve(LinksPersistInfo)) if (l.Item.Visibility != BarItemVisibility.Never) t.DropDownItems.Add(l.Item.CreateToolStripItem(l, false));
            return t;
        }
    }

    /// <summary>An item's place in a bar or menu.</summary>
    public class BarItemLink
    {
        public BarItemLink(BarItem item) { Item = item; }
        public BarItem Item { get; }
        public bool BeginGroup { get; set; }
        public string Caption => Item.Caption;
        public bool Visible { get; set; } = true;
    }

    public class BarItemLinkCollection : List<BarItemLink>
    {
        public BarItemLink Add(BarItem item) { var l = new BarItemLink(item); Add(l); return l; }
        public BarItemLink Add(BarItem item, bool beginGroup) { var l = Add(item); l.BeginGroup = beginGroup; return l; }
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
        /// <summary>The links: those added, then those given by the designer's persist infos.</summary>
        internal List<BarItemLink> Resolve(List<LinkPersistInfo> persist)
        {
            var l = new List<BarItemLink>(this);
            foreach (var p in persist) if (p.Item != null && !l.Exists(x => x.Item == p.Item)) l.Add(new BarItemLink(p.Item) { BeginGroup = p.BeginGroup });
            return l;
        }
    }

    public class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public BarItem Item { get; set; }
        public bool BeginGroup { get; set; }
    }

    public class LinksInfo : List<LinkPersistInfo>
    {
        public void AddRange(LinkPersistInfo[] infos) => base.AddRange(infos);
    }

    public class BarOptions
    {
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
        public bool MultiLine { get; set; }
        public bool UseWholeRow { get; set; }
        public bool DrawSizeGrip { get; set; }
        public bool AllowDelete { get; set; }
        public bool RotateWhenVertical { get; set; } = true;
    }

    /// <summary>A tool bar or status bar: a ToolStrip docked on the manager's form.</summary>
    public class Bar : Component
    {
        ToolStrip strip;
        public Bar() { }
        public Bar(BarManager manager) { Manager = manager; }
        public Bar(BarManager manager, string name) { Manager = manager; BarName = name; Text = name; }
        public BarManager Manager { get; set; }
        public string BarName { get; set; }
        public string Text { get; set; }
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public Point Offset { get; set; }
        public bool Visible { get; set; } = true;
        public BarOptions OptionsBar { get; } = new BarOptions();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public List<LinkPersistInfo> LinksPersistInfo { get; } = new List<LinkPersistInfo>();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public BarItemLink AddItem(BarItem item) { var l = ItemLinks.Add(item); Refresh(); return l; }
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(i); Refresh(); }

        /// <summary>Builds (or rebuilds) the ToolStrip on the form.</summary>
        internal void Refresh()
        {
            var form = Manager?.Form;
            if (form == null || !Visible) return;
            bool status = Manager.StatusBar == this;
            if (strip == null)
            {
                strip = status ? new StatusStrip() : new ToolStrip();
                strip.Dock = DockStyle == BarDockStyle.Bottom ? System.Windows.Forms.DockStyle.Bottom : DockStyle == BarDockStyle.Left ? System.Windows.Forms.DockStyle.Left :
                    DockStyle == BarDockStyle.Right ? System.Windows.Forms.DockStyle.Right : System.Windows.Forms.DockStyle.Top;
                strip.GripStyle = OptionsBar.DrawDragBorder ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden;
                strip.Text = Text;
                form.Controls.Add(strip);
            }
            strip.Items.Clear();
            foreach (var l in ItemLinks.Resolve(LinksPersistInfo))
            {
                if (l.Item.Visibility == BarItemVisibility.Never) continue;
                if (l.BeginGroup && strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                var mi = l.Item.CreateToolStripItem(l, l.Item is BarLargeButtonItem);
                ToolStripItem ti = mi;
                if (mi is ToolStripMenuItem m && !(l.Item is BarSubItem))
                {
                    var b = new ToolStripButton(m.Text, m.Image) { Enabled = m.Enabled, ToolTipText = m.ToolTipText, Tag = l.Item };
                    var link = l;
                    b.Click += (s, e) => link.Item.OnClick(link);
                    if (l.Item is BarLargeButtonItem) b.TextImageRelation = TextImageRelation.ImageAboveText;
                    ti = b;
                }
                strip.Items.Add(ti);
            }
        }
    }

    public class BarDockControl : Panel
    {
        public BarDockControl() { Size = Size.Empty; AutoSize = false; }
        public BarManager Manager { get; set; }
        public BarDockStyle DockStyle { get; set; }
    }

    public class BarManager : Component, ISupportInitialize, Utils.Menu.IDXMenuManager
    {
        Control form; int init;
        public BarManager() { }
        public BarManager(IContainer container) { container?.Add(this); }
        public List<Bar> Bars { get; } = new BarList();
        public BarItems Items { get; } = new BarItems();
        public List<BarDockControl> DockControls { get; } = new List<BarDockControl>();
        public Control Form { get => form; set { form = value; if (init == 0) RefreshBars(); } }
        public Bar StatusBar { get; set; }
        public Bar MainMenu { get; set; }
        public int MaxItemId { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public bool AllowCustomization { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public bool AllowShowToolbarsPopup { get; set; } = true;
        public bool AllowMoveBarOnToolbar { get; set; } = true;
        public bool ShowScreenTipsInToolbars { get; set; } = true;
        public Utils.ToolTipController ToolTipController { get; set; }
        public event ItemClickEventHandler ItemClick;
        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);
        public void BeginInit() => init++;
        public void EndInit() { if (init > 0) init--; if (init == 0) RefreshBars(); }
        void RefreshBars()
        {
            foreach (var i in Items) if (i.Manager == null) i.Manager = this;
            foreach (var b in Bars) { b.Manager = b.Manager ?? this; b.Refresh(); }
        }
        class BarList : List<Bar> { }
    }

    public class BarItems : List<BarItem>
    {
        public void AddRange(BarItem[] items) => base.AddRange(items);
        public BarItem this[string name] => Find(i => i.Name == name);
    }

    /// <summary>A context menu of bar items (a ContextMenuStrip when shown).</summary>
    public class PopupMenu : Component, ISupportInitialize
    {
        public PopupMenu() { }
        public PopupMenu(IContainer container) { container?.Add(this); }
        public PopupMenu(BarManager manager) { Manager = manager; }
        public BarManager Manager { get; set; }
        public string Name { get; set; }
        public List<LinkPersistInfo> LinksPersistInfo { get; } = new LinksInfo();
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public AppearanceObject MenuAppearance { get; } = new AppearanceObject();
        public bool Opened { get; private set; }
        public event CancelEventHandler BeforePopup;
        public event EventHandler Popup;
        public event EventHandler CloseUp;
        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(i); }
        public void ClearLinks() { ItemLinks.Clear(); LinksPersistInfo.Clear(); }

        /// <summary>The menu's WinForms form: the items in order, separators before group starts.</summary>
        public ContextMenuStrip CreateContextMenu()
        {
            var cms = new ContextMenuStrip();
            foreach (var l in ItemLinks.Resolve(LinksPersistInfo))
            {
                if (l.Item.Visibility == BarItemVisibility.Never || !l.Visible) continue;
                if (l.Item.Manager == null) l.Item.Manager = Manager;
                if (l.BeginGroup && cms.Items.Count > 0) cms.Items.Add(new ToolStripSeparator());
                cms.Items.Add(l.Item.CreateToolStripItem(l, false));
            }
            cms.Closed += (s, e) => { Opened = false; CloseUp?.Invoke(this, EventArgs.Empty); };
            return cms;
        }
        /// <summary>Shows the menu at a screen point.</summary>
        public void ShowPopup(Point screenPoint)
        {
            var c = new CancelEventArgs();
            BeforePopup?.Invoke(this, c);
            if (c.Cancel) return;
            var cms = CreateContextMenu();
            Opened = true;
            cms.Show(screenPoint);
            Popup?.Invoke(this, EventArgs.Empty);
        }
        public void ShowPopup(BarManager manager, Point screenPoint) { Manager = manager ?? Manager; ShowPopup(screenPoint); }
        public void HidePopup() { }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class PopupControlContainer : Panel
    {
        public BarManager Manager { get; set; }
        public bool ShowCloseButton { get; set; }
        public void ShowPopup(Point p) { var f = new Form { FormBorderStyle = FormBorderStyle.None, StartPosition = FormStartPosition.Manual, Location = p, ShowInTaskbar = false, Size = Size }; Dock = DockStyle.Fill; f.Controls.Add(this); Visible = true; f.Deactivate += (s, e) => f.Hide(); f.Show(); }
    }
}
