// Stand-in for DevExpress.LookAndFeel and DevExpress.Skins of the DevExpress WinForms suite:
// skin names are listed, the chosen skin is remembered; painting stays WinForms' (each skin is a
// small colour scheme used when the code asks a painter to draw).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils.Drawing;

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }
    public enum ActiveLookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, WindowsXP, Skin }

    /// <summary>The look and feel of one control, or (Default) of the whole application.</summary>
    public class UserLookAndFeel : Skins.ISkinProvider, IDisposable
    {
        static readonly UserLookAndFeel defaultLF = new UserLookAndFeel(null) { UseDefaultLookAndFeel = false, skinName = "DevExpress Style" };
        public static UserLookAndFeel Default => defaultLF;

        string skinName; LookAndFeelStyle style = LookAndFeelStyle.Skin;
        public UserLookAndFeel(object owner) { Owner = owner; }
        public object Owner { get; }
        public bool UseDefaultLookAndFeel { get; set; } = true;
        public bool UseWindowsXPTheme { get; set; }
        public event EventHandler StyleChanged;

        public string SkinName
        {
            get => UseDefaultLookAndFeel && this != defaultLF ? defaultLF.SkinName : skinName ?? defaultLF.skinName;
            set { skinName = value; OnStyleChanged(); }
        }
        public LookAndFeelStyle Style
        {
            get => UseDefaultLookAndFeel && this != defaultLF ? defaultLF.Style : style;
            set { style = value; OnStyleChanged(); }
        }
        public string ActiveSkinName => SkinName;
        public ActiveLookAndFeelStyle ActiveStyle => (ActiveLookAndFeelStyle)Enum.Parse(typeof(ActiveLookAndFeelStyle), Style.ToString());

        public void SetSkinStyle(string name)
        {
            skinName = name; style = LookAndFeelStyle.Skin;
            if (this != defaultLF) UseDefaultLookAndFeel = false;
            OnStyleChanged();
        }
        public void SetDefaultStyle() { UseDefaultLookAndFeel = true; OnStyleChanged(); }
        public void SetFlatStyle() { style = LookAndFeelStyle.Flat; UseDefaultLookAndFeel = false; OnStyleChanged(); }
        public void Assign(UserLookAndFeel lf) { skinName = lf.skinName; style = lf.style; UseDefaultLookAndFeel = lf.UseDefaultLookAndFeel; OnStyleChanged(); }
        protected internal void OnStyleChanged() { StyleChanged?.Invoke(this, EventArgs.Empty); if (this == defaultLF) DefaultStyleChanged?.Invoke(this, EventArgs.Empty); }
        /// <summary>Raised when the application's default look and feel changes (controls that follow it repaint).</summary>
        public static event EventHandler DefaultStyleChanged;

        /// <summary>Painters that draw with the active skin's colours.</summary>
        public Helpers.LookAndFeelPainters Painter => new Helpers.LookAndFeelPainters(Skins.SkinManager.Default.GetSkin(SkinName));
        public void Dispose() { }
        public override string ToString() => SkinName;
    }

    /// <summary>The form-level component that sets the application's default skin.</summary>
    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }
        public UserLookAndFeel LookAndFeel => UserLookAndFeel.Default;
    }

    public static class LookAndFeelHelper
    {
        /// <summary>Makes every control that follows the default look and feel lay out and paint again.</summary>
        public static void ForceDefaultLookAndFeelChanged() => UserLookAndFeel.Default.OnStyleChanged();
    }
}

namespace DevExpress.LookAndFeel.Helpers
{
    public class ObjectPainter
    {
        readonly Action<ObjectInfoArgs> draw;
        public ObjectPainter(Action<ObjectInfoArgs> draw) { this.draw = draw; }
        public void DrawObject(ObjectInfoArgs e) => draw(e);
    }

    public class LookAndFeelPainters
    {
        readonly Skins.Skin skin;
        public LookAndFeelPainters(Skins.Skin skin) { this.skin = skin; }
        public ObjectPainter GroupPanel => new ObjectPainter(e => e.Graphics.FillRectangle(e.Cache.GetSolidBrush(skin.BackColor), e.Bounds));
        public ObjectPainter Border => new ObjectPainter(e =>
        {
            var r = e.Bounds; r.Width--; r.Height--;
            e.Graphics.DrawRectangle(e.Cache.GetPen(skin.BorderColor), r);
        });
        public ObjectPainter Button => new ObjectPainter(e =>
        {
            var r = e.Bounds;
            using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(r, ControlPaint.Light(skin.ButtonColor), skin.ButtonColor, 90f))
                e.Graphics.FillRectangle(b, r);
            r.Width--; r.Height--;
            e.Graphics.DrawRectangle(e.Cache.GetPen(skin.BorderColor), r);
        });
    }
}

namespace DevExpress.Skins
{
    public interface ISkinProvider { string SkinName { get; } }

    public class SkinBorder
    {
        public Color All { get; set; }
    }
    public class SkinColor
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
    }
    public class SkinElement
    {
        public SkinElement(string name, Color border, Color back) { ElementName = name; Border.All = border; Color.BackColor = back; }
        public string ElementName { get; }
        public SkinBorder Border { get; } = new SkinBorder();
        public SkinColor Color { get; } = new SkinColor();
        public SkinPaddingEdges ContentMargins { get; set; } = new SkinPaddingEdges();
    }
    public class SkinPaddingEdges
    {
        public int Left { get; set; }
        public int Top { get; set; }
        public int Right { get; set; }
        public int Bottom { get; set; }
    }

    /// <summary>One skin: its name and colour scheme.</summary>
    public class Skin
    {
        public Skin(string name, Color back, Color border, Color button) { Name = name; BackColor = back; BorderColor = border; ButtonColor = button; }
        public string Name { get; }
        public Color BackColor { get; }
        public Color BorderColor { get; }
        public Color ButtonColor { get; }
        public SkinElement this[string elementName] => new SkinElement(elementName, BorderColor, BackColor);
    }

    public class SkinContainer
    {
        public SkinContainer(Skin skin) { Skin = skin; }
        public Skin Skin { get; }
        public string SkinName => Skin.Name;
    }

    public class SkinContainerCollection : List<SkinContainer>
    {
        public SkinContainer this[string name] => Find(s => string.Equals(s.SkinName, name, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>The skins the application knows.</summary>
    public class SkinManager
    {
        public static SkinManager Default { get; } = new SkinManager();
        public SkinContainerCollection Skins { get; } = new SkinContainerCollection();
        SkinManager()
        {
            void Add(string n, Color back, Color border, Color button) => Skins.Add(new SkinContainer(new Skin(n, back, border, button)));
            Add("DevExpress Style", Color.FromArgb(240, 240, 240), Color.FromArgb(160, 160, 160), Color.FromArgb(225, 225, 225));
            Add("Office 2013", Color.White, Color.FromArgb(171, 171, 171), Color.FromArgb(242, 242, 242));
            Add("Office 2010 Blue", Color.FromArgb(207, 221, 238), Color.FromArgb(132, 157, 189), Color.FromArgb(222, 233, 246));
            Add("Office 2010 Silver", Color.FromArgb(233, 237, 241), Color.FromArgb(164, 171, 180), Color.FromArgb(244, 246, 248));
            Add("Office 2010 Black", Color.FromArgb(96, 96, 96), Color.FromArgb(40, 40, 40), Color.FromArgb(140, 140, 140));
            Add("Blue", Color.FromArgb(235, 241, 250), Color.FromArgb(125, 160, 210), Color.FromArgb(195, 215, 245));
            Add("Black", Color.FromArgb(60, 60, 60), Color.Black, Color.FromArgb(100, 100, 100));
            Add("Caramel", Color.FromArgb(243, 235, 220), Color.FromArgb(170, 140, 100), Color.FromArgb(230, 210, 175));
            Add("Money Twins", Color.FromArgb(225, 235, 250), Color.FromArgb(100, 130, 180), Color.FromArgb(185, 205, 235));
            Add("Lilian", Color.FromArgb(245, 240, 245), Color.FromArgb(170, 150, 180), Color.FromArgb(225, 215, 230));
            Add("The Asphalt World", Color.FromArgb(210, 210, 205), Color.FromArgb(90, 90, 90), Color.FromArgb(180, 180, 175));
            Add("iMaginary", Color.FromArgb(250, 250, 250), Color.FromArgb(150, 150, 170), Color.FromArgb(230, 230, 240));
            Add("Coffee", Color.FromArgb(230, 220, 200), Color.FromArgb(130, 100, 70), Color.FromArgb(205, 185, 155));
            Add("Seven Classic", Color.FromArgb(240, 244, 249), Color.FromArgb(140, 160, 185), Color.FromArgb(220, 230, 242));
        }
        public Skin GetSkin(string name) => (Skins[name] ?? Skins[0]).Skin;
        public void RegisterAssembly(System.Reflection.Assembly a) { }
    }

    public static class CommonSkins
    {
        public const string SkinTextBorder = "TextBorder";
        public const string SkinGroupPanel = "GroupPanel";
        public const string SkinButton = "Button";
        public static Skin GetSkin(ISkinProvider provider) => SkinManager.Default.GetSkin(provider?.SkinName);
    }

    public static class EditorsSkins
    {
        public const string SkinTextBox = "TextBox";
        public static Skin GetSkin(ISkinProvider provider) => SkinManager.Default.GetSkin(provider?.SkinName);
    }

    public static class TabSkins
    {
        public const string SkinTabPane = "TabPane";
        public const string SkinTabHeader = "TabHeader";
        public static Skin GetSkin(ISkinProvider provider) => SkinManager.Default.GetSkin(provider?.SkinName);
    }
}
