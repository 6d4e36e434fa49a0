// Stand-in for DevExpress.Utils (appearance, formats, image collections, mouse args, tool tips,
// popup menus) of the DevExpress WinForms suite, built on System.Windows.Forms / System.Drawing.
// Shared base types: both halves of the stand-in (editors and grids) build on them.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum Trimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum HKeyPrefix { Default, None, Show, Hide }
    public enum FormatType { None, Numeric, DateTime, Custom }
    public enum ToolTipType { Default, Standard, SuperTip, Flyout }
    public enum ToolTipIconSize { Small, Large }
    public enum ToolTipIconType { None, Application, Asterisk, Error, Exclamation, Hand, Information, Question, Warning, WindLogo }
    public enum Locations { Default, Top, Left, Right, Bottom }

    /// <summary>Display/edit format: FormatString applied to values of FormatType.</summary>
    public class FormatInfo
    {
        public string FormatString { get; set; } = "";
        public FormatType FormatType { get; set; }
        public IFormatProvider Format { get; set; }
        public bool IsEmpty => string.IsNullOrEmpty(FormatString) && FormatType == FormatType.None;

        public virtual string GetDisplayText(object value)
        {
            if (value == null || value is DBNull) return "";
            if (string.IsNullOrEmpty(FormatString) || FormatType == FormatType.None) return Convert.ToString(value, CultureInfo.CurrentCulture);
            try
            {
                string fmt = FormatString.Contains("{") ? FormatString : "{0:" + FormatString + "}";
                object v = value;
                if (FormatType == FormatType.DateTime && !(v is DateTime) && DateTime.TryParse(Convert.ToString(v), out var d)) v = d;
                if (FormatType == FormatType.Numeric && v is string s && decimal.TryParse(s, out var n)) v = n;
                return string.Format(Format ?? CultureInfo.CurrentCulture, fmt, v);
            }
            catch (FormatException) { return Convert.ToString(value); }
        }
        public void Assign(FormatInfo f) { FormatString = f.FormatString; FormatType = f.FormatType; Format = f.Format; }
    }

    public class TextOptions
    {
        internal Action Changed;
        HorzAlignment h; VertAlignment v; WordWrap w; Trimming t;
        public HorzAlignment HAlignment { get => h; set { h = value; Changed?.Invoke(); } }
        public VertAlignment VAlignment { get => v; set { v = value; Changed?.Invoke(); } }
        public WordWrap WordWrap { get => w; set { w = value; Changed?.Invoke(); } }
        public Trimming Trimming { get => t; set { t = value; Changed?.Invoke(); } }
        public HKeyPrefix HotkeyPrefix { get; set; }

        public StringFormat GetStringFormat()
        {
            var sf = new StringFormat();
            sf.Alignment = h == HorzAlignment.Center ? StringAlignment.Center : h == HorzAlignment.Far ? StringAlignment.Far : StringAlignment.Near;
            sf.LineAlignment = v == VertAlignment.Top ? StringAlignment.Near : v == VertAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
            if (w == WordWrap.NoWrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
            switch (t)
            {
                case Trimming.Character: sf.Trimming = StringTrimming.Character; break;
                case Trimming.Word: sf.Trimming = StringTrimming.Word; break;
                case Trimming.EllipsisWord: sf.Trimming = StringTrimming.EllipsisWord; break;
                case Trimming.EllipsisPath: sf.Trimming = StringTrimming.EllipsisPath; break;
                case Trimming.None: sf.Trimming = StringTrimming.None; break;
                default: sf.Trimming = StringTrimming.EllipsisCharacter; break;
            }
            return sf;
        }

        /// <summary>The matching ContentAlignment for a WinForms control.</summary>
        public ContentAlignment ToContentAlignment(ContentAlignment fallback)
        {
            if (h == HorzAlignment.Default && v == VertAlignment.Default) return fallback;
            int col = h == HorzAlignment.Center ? 1 : h == HorzAlignment.Far ? 2 : h == HorzAlignment.Near ? 0 : ColOf(fallback);
            int row = v == VertAlignment.Top ? 0 : v == VertAlignment.Bottom ? 2 : v == VertAlignment.Center ? 1 : RowOf(fallback);
            return (ContentAlignment)(1 << (row * 4 + col));
        }
        static int ColOf(ContentAlignment a) { int i = 0; while (((int)a >> i) > 1) i++; return i % 4; }
        static int RowOf(ContentAlignment a) { int i = 0; while (((int)a >> i) > 1) i++; return i / 4; }
    }

    public class AppearanceOptions
    {
        public bool UseBackColor { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseFont { get; set; }
        public bool UseTextOptions { get; set; }
        public bool UseImage { get; set; }
        public bool UseBorderColor { get; set; }
        public bool UseImageAlign { get; set; }
    }

    /// <summary>Colours, font and text layout of a control element; Changed fires on every change
    /// so the owning WinForms control can apply them.</summary>
    public class AppearanceObject : IDisposable
    {
        Color back, back2, fore, border; Font font; Image image;
        public AppearanceObject() { TextOptions.Changed = OnChanged; }
        public event EventHandler Changed;
        protected void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public Color BackColor { get => back; set { back = value; Options.UseBackColor = !value.IsEmpty; OnChanged(); } }
        public Color BackColor2 { get => back2; set { back2 = value; OnChanged(); } }
        public Color ForeColor { get => fore; set { fore = value; Options.UseForeColor = !value.IsEmpty; OnChanged(); } }
        public Color BorderColor { get => border; set { border = value; Options.UseBorderColor = !value.IsEmpty; OnChanged(); } }
        public Font Font { get => font; set { font = value; Options.UseFont = value != null; OnChanged(); } }
        public Image Image { get => image; set { image = value; Options.UseImage = value != null; OnChanged(); } }
        public ContentAlignment ImageAlign { get; set; } = ContentAlignment.MiddleCenter;
        public LinearGradientMode GradientMode { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
        public string Name { get; set; }

        public Font GetFont() => font ?? Control.DefaultFont;
        public Color GetForeColor() => fore.IsEmpty ? SystemColors.ControlText : fore;
        public Color GetBackColor() => back.IsEmpty ? SystemColors.Window : back;
        public Brush GetForeBrush(Drawing.GraphicsCache cache) => cache.GetSolidBrush(GetForeColor());
        public Brush GetBackBrush(Drawing.GraphicsCache cache) => cache.GetSolidBrush(GetBackColor());
        public StringFormat GetStringFormat() => TextOptions.GetStringFormat();
        public StringFormat GetStringFormat(TextOptions options) => (options ?? TextOptions).GetStringFormat();

        public void FillRectangle(Drawing.GraphicsCache cache, Rectangle r)
        {
            if (!back2.IsEmpty && r.Width > 0 && r.Height > 0)
                using (var b = new LinearGradientBrush(r, GetBackColor(), back2, GradientMode)) cache.Graphics.FillRectangle(b, r);
            else cache.Graphics.FillRectangle(GetBackBrush(cache), r);
        }
        public void DrawBackground(Drawing.GraphicsCache cache, Rectangle r) => FillRectangle(cache, r);
        public void DrawString(Drawing.GraphicsCache cache, string text, Rectangle r) =>
            cache.Graphics.DrawString(text, GetFont(), GetForeBrush(cache), r, GetStringFormat());
        public void DrawString(Drawing.GraphicsCache cache, string text, Rectangle r, Brush brush) =>
            cache.Graphics.DrawString(text, GetFont(), brush, r, GetStringFormat());

        public virtual void Assign(AppearanceObject a)
        {
            back = a.back; back2 = a.back2; fore = a.fore; border = a.border; font = a.font; image = a.image;
            ImageAlign = a.ImageAlign; GradientMode = a.GradientMode;
            Options.UseBackColor = a.Options.UseBackColor; Options.UseForeColor = a.Options.UseForeColor;
            Options.UseFont = a.Options.UseFont; Options.UseTextOptions = a.Options.UseTextOptions;
            TextOptions.HAlignment = a.TextOptions.HAlignment; TextOptions.VAlignment = a.TextOptions.VAlignment;
            TextOptions.WordWrap = a.TextOptions.WordWrap; TextOptions.Trimming = a.TextOptions.Trimming;
            OnChanged();
        }
        public void Reset() { back = back2 = fore = border = Color.Empty; font = null; image = null; OnChanged(); }
        public void Dispose() { }

        /// <summary>Applies the set colours and font to a WinForms control (and keeps applying them).</summary>
        public void BindTo(Control c)
        {
            EventHandler apply = (s, e) =>
            {
                if (!back.IsEmpty) c.BackColor = back;
                if (!fore.IsEmpty) c.ForeColor = fore;
                if (font != null) c.Font = font;
            };
            Changed += apply;
            apply(this, EventArgs.Empty);
        }
    }

    public class AppearanceObjectEx : AppearanceObject
    {
        public AppearanceOptionsEx OptionsEx { get; } = new AppearanceOptionsEx();
    }
    public class AppearanceOptionsEx { public bool HighPriority { get; set; } }

    /// <summary>Appearances of a control in its states.</summary>
    public class AppearanceDefault : AppearanceObject { }

    /// <summary>The images of an ImageCollection as a resource stores them. Besides serialization it
    /// converts from the bytes of one image file: a strip of square images (width a multiple of the
    /// height) gives one image per square, any other image gives itself.</summary>
    [Serializable, TypeConverter(typeof(ImageCollectionStreamerConverter))]
    public class ImageCollectionStreamer : ISerializable
    {
        public List<Image> Images { get; } = new List<Image>();
        public ImageCollectionStreamer() { }
        public static ImageCollectionStreamer FromImageBytes(byte[] bytes)
        {
            var s = new ImageCollectionStreamer();
            if (bytes == null || bytes.Length == 0) return s;
            var img = Image.FromStream(new MemoryStream(bytes));
            int h = img.Height;
            if (h > 0 && img.Width > h && img.Width % h == 0)
                for (int x = 0; x < img.Width; x += h)
                {
                    var part = new Bitmap(h, h);
                    using (var g = Graphics.FromImage(part)) g.DrawImage(img, new Rectangle(0, 0, h, h), new Rectangle(x, 0, h, h), GraphicsUnit.Pixel);
                    s.Images.Add(part);
                }
            else s.Images.Add(img);
            return s;
        }
        public ImageCollectionStreamer(ImageCollection owner) { Images.AddRange(owner.Images); }
        protected ImageCollectionStreamer(SerializationInfo info, StreamingContext context)
        {
            if (info.GetValue("Images", typeof(byte[][])) is byte[][] list)
                foreach (var b in list) Images.Add(Image.FromStream(new MemoryStream(b)));
        }
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            var list = new List<byte[]>();
            foreach (var img in Images) { var ms = new MemoryStream(); img.Save(ms, System.Drawing.Imaging.ImageFormat.Png); list.Add(ms.ToArray()); }
            info.AddValue("Images", list.ToArray());
        }
    }

    public class ImageCollectionStreamerConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) =>
            sourceType == typeof(byte[]) || sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is byte[] b) return ImageCollectionStreamer.FromImageBytes(b);
            if (value is string s) return ImageCollectionStreamer.FromImageBytes(s.Trim() == "" ? null : Convert.FromBase64String(s.Trim()));
            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>A list of images referred to by index (ImageIndex of links, buttons, nodes).</summary>
    public class ImageCollection : Component, ISupportInitialize
    {
        public ImageCollection() { }
        public ImageCollection(IContainer container) { container?.Add(this); }
        public ImageCollectionImages Images { get; } = new ImageCollectionImages();
        public Size ImageSize { get; set; } = new Size(16, 16);
        public Color TransparentColor { get; set; }
        public ImageCollectionStreamer ImageStream
        {
            get => new ImageCollectionStreamer(this);
            set { Images.Clear(); if (value != null) foreach (var i in value.Images) Images.Add(i); }
        }
        public void AddImage(Image image) => Images.Add(image);
        public void AddImage(Image image, string name) => Images.Add(image, name);
        public void Clear() => Images.Clear();
        public void BeginInit() { }
        public void EndInit() { }
        public static Image GetImage(object images, int index)
        {
            if (index < 0) return null;
            if (images is ImageCollection ic) return index < ic.Images.Count ? ic.Images[index] : null;
            if (images is ImageList il) return index < il.Images.Count ? il.Images[index] : null;
            return null;
        }
        /// <summary>The images as a WinForms ImageList (for controls that take one).</summary>
        public ImageList ToImageList()
        {
            var il = new ImageList { ImageSize = ImageSize, ColorDepth = ColorDepth.Depth32Bit };
            foreach (var i in Images) il.Images.Add(i);
            return il;
        }
    }

    public class ImageCollectionImages : List<Image>
    {
        readonly Dictionary<string, Image> names = new Dictionary<string, Image>();
        public Image this[string name] => names.TryGetValue(name, out var i) ? i : null;
        public void Add(Image image, string name) { Add(image); if (name != null) names[name] = image; }
        public void SetKeyName(int index, string name) { if (index >= 0 && index < Count) names[name] = this[index]; }
        public new void AddRange(IEnumerable<Image> images) => base.AddRange(images);
        public void AddRange(Image[] images) => base.AddRange(images);
        public string[] Keys => new List<string>(names.Keys).ToArray();
        public Image[] InnerImages => ToArray();
    }

    public class DXMouseEventArgs : MouseEventArgs
    {
        public DXMouseEventArgs(MouseButtons buttons, int clicks, int x, int y, int delta) : base(buttons, clicks, x, y, delta) { }
        public bool Handled { get; set; }
        public bool IsHMouseWheel { get; set; }

        /// <summary>The mouse details of an event: the args themselves when they carry them,
        /// else the current mouse state (screen position).</summary>
        public static DXMouseEventArgs GetMouseArgs(EventArgs e)
        {
            if (e is DXMouseEventArgs dx) return dx;
            if (e is MouseEventArgs m) return new DXMouseEventArgs(m.Button, m.Clicks, m.X, m.Y, m.Delta);
            var p = Control.MousePosition;
            return new DXMouseEventArgs(Control.MouseButtons, 0, p.X, p.Y, 0);
        }
        public static DXMouseEventArgs GetMouseArgs(Control control, EventArgs e)
        {
            if (e is MouseEventArgs) return GetMouseArgs(e);
            var p = control.PointToClient(Control.MousePosition);
            return new DXMouseEventArgs(Control.MouseButtons, 0, p.X, p.Y, 0);
        }
    }

    public class KeyShortcut
    {
        public KeyShortcut() { }
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; set; }
        public bool IsExist => Key != Keys.None;
        public static readonly KeyShortcut Empty = new KeyShortcut();
        public override string ToString() => Key.ToString();
    }

    public struct PointFloat
    {
        public PointFloat(float x, float y) { X = x; Y = y; }
        public float X { get; set; }
        public float Y { get; set; }
        public static implicit operator PointF(PointFloat p) => new PointF(p.X, p.Y);
    }

    public class SuperToolTip
    {
        public List<object> Items { get; } = new List<object>();
        public override string ToString() => string.Join(Environment.NewLine, Items);
    }

    /// <summary>Shows tool tips for controls whose ToolTipController names it, through a WinForms ToolTip.</summary>
    public class ToolTipController : Component
    {
        readonly ToolTip tip = new ToolTip();
        static ToolTipController defaultController;
        public ToolTipController() { }
        public ToolTipController(IContainer container) { container?.Add(this); }
        public static ToolTipController DefaultController => defaultController ?? (defaultController = new ToolTipController());
        public ToolTipType ToolTipType { get; set; }
        public ToolTipIconSize IconSize { get; set; }
        public ToolTipIconType IconType { get; set; }
        public bool Rounded { get; set; }
        public bool ShowBeak { get; set; }
        public bool AllowHtmlText { get; set; }
        public bool Active { get => tip.Active; set => tip.Active = value; }
        public int InitialDelay { get => tip.InitialDelay; set => tip.InitialDelay = value; }
        public int AutoPopDelay { get => tip.AutoPopDelay; set => tip.AutoPopDelay = value; }
        public int ReshowDelay { get => tip.ReshowDelay; set => tip.ReshowDelay = value; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceTitle { get; } = new AppearanceObject();
        public event EventHandler BeforeShow;

        public void SetToolTip(Control c, string text) => tip.SetToolTip(c, text);
        public string GetToolTip(Control c) => tip.GetToolTip(c);
        public void SetTitle(Control c, string title) { tip.ToolTipTitle = title; }
        public void SetSuperTip(Control c, SuperToolTip s) => tip.SetToolTip(c, s?.ToString());
        public void SetAllowHtmlText(Control c, DefaultBoolean v) { }
        public void SetToolTipIconType(Control c, ToolTipIconType t) { }
        public void ShowHint(string text, Point screenPoint)
        {
            BeforeShow?.Invoke(this, EventArgs.Empty);
            var f = Form.ActiveForm;
            if (f != null) tip.Show(text, f, f.PointToClient(screenPoint), AutoPopDelay > 0 ? AutoPopDelay : 5000);
        }
        public void ShowHint(string text) => ShowHint(text, Control.MousePosition);
        public void HideHint() { var f = Form.ActiveForm; if (f != null) tip.Hide(f); }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>The form-level tool tip component: hands on to the default controller.</summary>
    public class DefaultToolTipController : Component
    {
        public DefaultToolTipController() { }
        public DefaultToolTipController(IContainer container) { container?.Add(this); }
        public ToolTipController DefaultController => ToolTipController.DefaultController;
        public void SetToolTip(Control c, string text) => DefaultController.SetToolTip(c, text);
        public string GetToolTip(Control c) => DefaultController.GetToolTip(c);
        public void SetTitle(Control c, string t) => DefaultController.SetTitle(c, t);
        public void SetAllowHtmlText(Control c, DefaultBoolean v) { }
        public void SetToolTipIconType(Control c, ToolTipIconType t) { }
        public void SetSuperTip(Control c, SuperToolTip s) => DefaultController.SetSuperTip(c, s);
    }
}

namespace DevExpress.Utils.Drawing
{
    public enum ObjectState { Normal = 0, Hot = 1, Pressed = 2, Disabled = 4, Selected = 8 }

    /// <summary>A Graphics with cached brushes and pens.</summary>
    public class GraphicsCache : IDisposable
    {
        readonly Dictionary<Color, SolidBrush> brushes = new Dictionary<Color, SolidBrush>();
        readonly Dictionary<Color, Pen> pens = new Dictionary<Color, Pen>();
        public GraphicsCache(Graphics g) { Graphics = g; }
        public GraphicsCache(PaintEventArgs e) { Graphics = e.Graphics; }
        public Graphics Graphics { get; }
        public Brush GetSolidBrush(Color c) { if (!brushes.TryGetValue(c, out var b)) brushes[c] = b = new SolidBrush(c); return b; }
        public Pen GetPen(Color c) { if (!pens.TryGetValue(c, out var p)) pens[c] = p = new Pen(c); return p; }
        public void FillRectangle(Brush b, Rectangle r) => Graphics.FillRectangle(b, r);
        public void FillRectangle(Color c, Rectangle r) => Graphics.FillRectangle(GetSolidBrush(c), r);
        public void DrawRectangle(Pen p, Rectangle r) => Graphics.DrawRectangle(p, r);
        public void DrawString(string s, Font f, Brush b, Rectangle r, StringFormat sf) => Graphics.DrawString(s, f, b, r, sf);
        public void DrawImage(Image i, Rectangle r) => Graphics.DrawImage(i, r);
        public void DrawImage(Image i, Point p) => Graphics.DrawImage(i, p);
        public void Dispose()
        {
            foreach (var b in brushes.Values) b.Dispose();
            foreach (var p in pens.Values) p.Dispose();
            brushes.Clear(); pens.Clear();
        }
    }

    public class ObjectInfoArgs
    {
        public ObjectInfoArgs() { }
        public ObjectInfoArgs(GraphicsCache cache) { Cache = cache; }
        public ObjectInfoArgs(GraphicsCache cache, Rectangle bounds, ObjectState state) { Cache = cache; Bounds = bounds; State = state; }
        public GraphicsCache Cache { get; set; }
        public Graphics Graphics => Cache?.Graphics;
        public Rectangle Bounds { get; set; }
        public ObjectState State { get; set; }
    }

    public class StyleObjectInfoArgs : ObjectInfoArgs
    {
        public StyleObjectInfoArgs() { }
        public StyleObjectInfoArgs(GraphicsCache cache) : base(cache) { }
        public StyleObjectInfoArgs(GraphicsCache cache, Rectangle bounds, AppearanceObject appearance) : base(cache) { Bounds = bounds; SetAppearance(appearance); }
        public StyleObjectInfoArgs(GraphicsCache cache, Rectangle bounds, AppearanceObject appearance, ObjectState state) : base(cache, bounds, state) { SetAppearance(appearance); }
        public AppearanceObject Appearance { get; private set; } = new AppearanceObject();
        public void SetAppearance(AppearanceObject a) { Appearance = a ?? new AppearanceObject(); }
    }
}

namespace DevExpress.Utils.Win
{
    /// <summary>A control that owns a popup window.</summary>
    public interface IPopupControl
    {
        Form PopupWindow { get; }
        void ClosePopup();
    }
}

namespace DevExpress.Utils.Menu
{
    public class DXMenuItem
    {
        public DXMenuItem() { }
        public DXMenuItem(string caption) { Caption = caption; }
        public DXMenuItem(string caption, EventHandler click) { Caption = caption; if (click != null) Click += click; }
        public DXMenuItem(string caption, EventHandler click, Image image) : this(caption, click) { Image = image; }
        public string Caption { get; set; }
        public Image Image { get; set; }
        public bool BeginGroup { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        public Keys Shortcut { get; set; }
        public event EventHandler Click;
        public void PerformClick() => OnClick();
        protected virtual void OnClick() => Click?.Invoke(this, EventArgs.Empty);

        /// <summary>The WinForms menu item that shows this item.</summary>
        public virtual ToolStripItem CreateToolStripItem()
        {
            var t = new ToolStripMenuItem(Caption, Image, (s, e) => OnClick()) { Enabled = Enabled, Visible = Visible, Tag = this, ShortcutKeys = Shortcut };
            return t;
        }
    }

    public class DXMenuCheckItem : DXMenuItem
    {
        public DXMenuCheckItem() { }
        public DXMenuCheckItem(string caption) : base(caption) { }
        public DXMenuCheckItem(string caption, bool check) : base(caption) { Checked = check; }
        public DXMenuCheckItem(string caption, bool check, Image image, EventHandler checkedChanged) : base(caption, null, image)
        { Checked = check; if (checkedChanged != null) CheckedChanged += checkedChanged; }
        bool isChecked;
        public bool Checked { get => isChecked; set { if (isChecked == value) return; isChecked = value; CheckedChanged?.Invoke(this, EventArgs.Empty); } }
        public event EventHandler CheckedChanged;
        protected override void OnClick() { Checked = !Checked; base.OnClick(); }
        public override ToolStripItem CreateToolStripItem()
        {
            var t = (ToolStripMenuItem)base.CreateToolStripItem();
            t.Checked = Checked;
            return t;
        }
    }

    public class DXMenuItemCollection : List<DXMenuItem>
    {
        public new void Add(DXMenuItem item) => base.Add(item);
    }

    public class DXSubMenuItem : DXMenuItem
    {
        public DXSubMenuItem() { }
        public DXSubMenuItem(string caption) : base(caption) { }
        public DXMenuItemCollection Items { get; } = new DXMenuItemCollection();
        public event EventHandler BeforePopup;
        public override ToolStripItem CreateToolStripItem()
        {
            var t = (ToolStripMenuItem)base.CreateToolStripItem();
            t.DropDownOpening += (s, e) => BeforePopup?.Invoke(this, EventArgs.Empty);
            foreach (var i in Items)
            {
                if (i.BeginGroup && t.DropDownItems.Count > 0) t.DropDownItems.Add(new ToolStripSeparator());
                t.DropDownItems.Add(i.CreateToolStripItem());
            }
            return t;
        }
    }

    /// <summary>A popup menu; shown as a WinForms ContextMenuStrip.</summary>
    public class DXPopupMenu : DXSubMenuItem
    {
        public DXPopupMenu() { }
        public DXPopupMenu(string caption) : base(caption) { }
        public event EventHandler CloseUp;

        public ContextMenuStrip CreateContextMenu()
        {
            var cms = new ContextMenuStrip();
            foreach (var i in Items)
            {
                if (!i.Visible) continue;
                if (i.BeginGroup && cms.Items.Count > 0) cms.Items.Add(new ToolStripSeparator());
                cms.Items.Add(i.CreateToolStripItem());
            }
            cms.Closed += (s, e) => CloseUp?.Invoke(this, EventArgs.Empty);
            return cms;
        }
        public void ShowPopup(Control control, Point pt) => CreateContextMenu().Show(control, pt);
    }

    public static class MenuManagerHelper
    {
        public static void ShowMenu(DXPopupMenu menu, Control control, Point pt) => menu.ShowPopup(control, pt);
    }
}
