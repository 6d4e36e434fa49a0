// Stand-in for DevExpress.XtraWizard of the DevExpress WinForms suite: a wizard on WinForms — a
// header (page title, description, image), the selected page, and Back/Next/Finish/Cancel/Help
// buttons; SelectedPageChanging (cancelable, redirectable), SelectedPageChanged, PageCommit,
// FinishClick and CancelClick are raised as the buttons are used.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraWizard
{
    public enum Direction { Forward, Backward }
    public enum WizardStyle { Wizard97, WizardAero }

    public class WizardPageChangedEventArgs : EventArgs
    {
        public WizardPageChangedEventArgs(BaseWizardPage prevPage, BaseWizardPage page, Direction direction) { PrevPage = prevPage; Page = page; Direction = direction; }
        public BaseWizardPage PrevPage { get; }
        public BaseWizardPage Page { get; protected set; }
        public Direction Direction { get; }
    }
    public delegate void WizardPageChangedEventHandler(object sender, WizardPageChangedEventArgs e);

    public class WizardPageChangingEventArgs : WizardPageChangedEventArgs
    {
        public WizardPageChangingEventArgs(BaseWizardPage prevPage, BaseWizardPage page, Direction direction) : base(prevPage, page, direction) { }
        public new BaseWizardPage Page { get => base.Page; set => base.Page = value; }
        public bool Cancel { get; set; }
    }
    public delegate void WizardPageChangingEventHandler(object sender, WizardPageChangingEventArgs e);

    public class WizardButtonClickEventArgs : CancelEventArgs
    {
        public WizardButtonClickEventArgs(BaseWizardPage page) { Page = page; }
        public BaseWizardPage Page { get; }
        public bool Handled { get; set; }
    }
    public delegate void WizardButtonClickEventHandler(object sender, WizardButtonClickEventArgs e);

    public class WizardCommandButtonClickEventArgs : CancelEventArgs
    {
        public WizardCommandButtonClickEventArgs(BaseWizardPage page) { Page = page; }
        public BaseWizardPage Page { get; }
    }

    /// <summary>A page of the wizard: a panel holding the page's controls.</summary>
    [ToolboxItem(false)]
    public class BaseWizardPage : Panel
    {
        public BaseWizardPage() { Visible = false; }
        public WizardControl Owner => Parent as WizardControl;
        public bool AllowNext { get; set; } = true;
        public bool AllowBack { get; set; } = true;
        public bool AllowCancel { get; set; } = true;
        public bool AllowFinish { get; set; } = true;
        public override string Text { get => base.Text; set { base.Text = value; Owner?.UpdateChrome(); } }
        public event EventHandler PageCommit;
        public event CancelEventHandler PageValidating;
        public event EventHandler PageInit;
        internal void RaisePageCommit() => PageCommit?.Invoke(this, EventArgs.Empty);
        internal bool RaisePageValidating() { var e = new CancelEventArgs(); PageValidating?.Invoke(this, e); return !e.Cancel; }
        internal void RaisePageInit() => PageInit?.Invoke(this, EventArgs.Empty);
    }

    public class WizardPage : BaseWizardPage
    {
        string description = "";
        public string DescriptionText { get => description; set { description = value ?? ""; Owner?.UpdateChrome(); } }
    }

    public class WelcomeWizardPage : BaseWizardPage
    {
        public string IntroductionText { get; set; } = "";
        public string ProceedText { get; set; } = "";
    }

    public class CompletionWizardPage : BaseWizardPage
    {
        public string FinishText { get; set; } = "";
        public string ProceedText { get; set; } = "";
    }

    public class WizardPageCollection : System.Collections.ObjectModel.Collection<BaseWizardPage>
    {
        readonly WizardControl owner;
        internal WizardPageCollection(WizardControl owner) { this.owner = owner; }
        protected override void InsertItem(int index, BaseWizardPage page) { base.InsertItem(index, page); owner.AttachPage(page); }
        protected override void RemoveItem(int index) { var p = this[index]; base.RemoveItem(index); owner.Controls.Remove(p); }
        public void AddRange(BaseWizardPage[] pages) { foreach (var p in pages) Add(p); }
    }

    public class WizardControl : Control, ISupportInitialize
    {
        readonly Panel header = new Panel { Dock = DockStyle.Top, Height = 64, BackColor = Color.White };
        readonly Panel footer = new Panel { Dock = DockStyle.Bottom, Height = 44 };
        readonly Panel body = new Panel { Dock = DockStyle.Fill };
        readonly Button back = new Button { Text = "< &Back", Width = 75 }, next = new Button { Text = "&Next >", Width = 75 },
            cancel = new Button { Text = "Cancel", Width = 75 }, help = new Button { Text = "&Help", Width = 75 };
        BaseWizardPage selected;
        int init;
        public WizardControl()
        {
            Pages = new WizardPageCollection(this);
            Dock = DockStyle.Fill;
            header.Paint += PaintHeader;
            foreach (var b in new[] { help, cancel, next, back }) footer.Controls.Add(b);
            footer.Resize += (s, e) => LayoutButtons();
            footer.Paint += (s, e) => e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, footer.Width, 0);
            back.Click += (s, e) => Go(Direction.Backward);
            next.Click += (s, e) => { if (IsLast(selected)) Finish(); else Go(Direction.Forward); };
            cancel.Click += (s, e) => Cancel();
            help.Click += (s, e) => HelpClick?.Invoke(this, new WizardButtonClickEventArgs(selected));
            Controls.Add(body); Controls.Add(footer); Controls.Add(header);
        }
        public WizardPageCollection Pages { get; }
        public Image HeaderImage { get; set; }
        public Image Image { get; set; }
        public bool ShowHeaderImage { get; set; }
        bool helpVisible = true;
        public bool HelpVisible { get => helpVisible; set { helpVisible = help.Visible = value; LayoutButtons(); } }
        public WizardStyle WizardStyle { get; set; }
        public string NextText { get => next.Text; set => next.Text = value; }
        public string PreviousText { get => back.Text; set => back.Text = value; }
        public string CancelText { get => cancel.Text; set => cancel.Text = value; }
        public string FinishText { get; set; } = "&Finish";
        public string HelpText { get => help.Text; set => help.Text = value; }
        public Utils.AppearanceObject Appearance { get; } = new Utils.AppearanceObject();
        public LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new LookAndFeel.UserLookAndFeel(null);
        public event WizardPageChangingEventHandler SelectedPageChanging;
        public event WizardPageChangedEventHandler SelectedPageChanged;
        public event CancelEventHandler FinishClick;
        public event CancelEventHandler CancelClick;
        public event WizardButtonClickEventHandler NextClick;
        public event WizardButtonClickEventHandler PrevClick;
        public event WizardButtonClickEventHandler HelpClick;

        public BaseWizardPage SelectedPage
        {
            get => selected;
            set { if (value != null && Pages.Contains(value)) Show(value); }
        }
        public int SelectedPageIndex { get => selected == null ? -1 : Pages.IndexOf(selected); set { if (value >= 0 && value < Pages.Count) Show(Pages[value]); } }

        internal void AttachPage(BaseWizardPage p)
        {
            p.Dock = DockStyle.Fill;
            body.Controls.Add(p);
            if (selected == null) Show(p);
            else UpdateChrome();
        }
        bool IsLast(BaseWizardPage p) => p is CompletionWizardPage || Pages.IndexOf(p) == Pages.Count - 1;

        void Show(BaseWizardPage p)
        {
            foreach (var x in Pages) x.Visible = x == p;
            selected = p;
            p.BringToFront();
            p.RaisePageInit();
            UpdateChrome();
        }

        /// <summary>Moves to the neighbouring page; the handlers may cancel or redirect the move.</summary>
        void Go(Direction dir)
        {
            if (selected == null) return;
            int i = Pages.IndexOf(selected) + (dir == Direction.Forward ? 1 : -1);
            if (i < 0 || i >= Pages.Count) return;
            var click = new WizardButtonClickEventArgs(selected);
            if (dir == Direction.Forward) NextClick?.Invoke(this, click); else PrevClick?.Invoke(this, click);
            if (click.Handled || click.Cancel) return;
            if (dir == Direction.Forward && !selected.RaisePageValidating()) return;
            var e = new WizardPageChangingEventArgs(selected, Pages[i], dir);
            SelectedPageChanging?.Invoke(this, e);
            if (e.Cancel || e.Page == null || e.Page == selected) return;
            var prev = selected;
            if (dir == Direction.Forward) prev.RaisePageCommit();   // the step left forward is committed, then the next page inits
            Show(e.Page);
            SelectedPageChanged?.Invoke(this, new WizardPageChangedEventArgs(prev, e.Page, dir));
        }
        void Finish()
        {
            if (!selected.RaisePageValidating()) return;
            selected.RaisePageCommit();
            var e = new CancelEventArgs();
            FinishClick?.Invoke(this, e);
            var f = FindForm();
            if (!e.Cancel && f != null && !f.IsDisposed) { f.DialogResult = DialogResult.OK; f.Close(); }
        }
        void Cancel()
        {
            var e = new CancelEventArgs();
            CancelClick?.Invoke(this, e);
            var f = FindForm();
            if (!e.Cancel && f != null) { f.DialogResult = DialogResult.Cancel; f.Close(); }
        }

        internal void UpdateChrome()
        {
            if (selected == null) return;
            int i = Pages.IndexOf(selected);
            back.Enabled = i > 0 && selected.AllowBack;
            bool last = IsLast(selected);
            next.Text = last ? FinishText : next.Text == FinishText ? "&Next >" : next.Text;
            next.Enabled = last ? selected.AllowFinish : selected.AllowNext;
            cancel.Enabled = selected.AllowCancel;
            header.Visible = selected is WizardPage || ShowHeaderImage;
            header.Invalidate();
        }
        void LayoutButtons()
        {
            int x = footer.Width - 10;
            foreach (var b in new[] { help, cancel, next, back })
            {
                if (b == help && !helpVisible) continue;
                x -= b.Width;
                b.Location = new Point(x, 10);
                x -= b == cancel ? 12 : 4;
            }
        }
        void PaintHeader(object sender, PaintEventArgs e)
        {
            if (selected == null) return;
            int right = header.Width;
            if (ShowHeaderImage && HeaderImage != null)
            {
                var img = HeaderImage;
                int h = Math.Min(img.Height, header.Height - 4), w = img.Width * h / Math.Max(1, img.Height);
                e.Graphics.DrawImage(img, header.Width - w - 4, (header.Height - h) / 2, w, h);
                right -= w + 8;
            }
            using (var bold = new Font(Font, FontStyle.Bold))
                TextRenderer.DrawText(e.Graphics, selected.Text, bold, new Rectangle(12, 8, right - 12, bold.Height + 2), Color.Black, TextFormatFlags.EndEllipsis);
            if (selected is WizardPage wp)
                TextRenderer.DrawText(e.Graphics, wp.DescriptionText, Font, new Rectangle(24, 12 + Font.Height + 2, right - 24, header.Height - Font.Height - 14), Color.Black, TextFormatFlags.WordBreak | TextFormatFlags.EndEllipsis);
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, header.Height - 1, header.Width, header.Height - 1);
        }
        public void BeginInit() => init++;
        public void EndInit() { if (init > 0) init--; UpdateChrome(); LayoutButtons(); }
    }
}

namespace DevExpress.XtraSplashScreen
{
    /// <summary>Shows and closes the application's wait form (a WaitDialogForm).</summary>
    public class SplashScreenManager : Component
    {
        static Utils.WaitDialogForm wait;
        public SplashScreenManager() { }
        public SplashScreenManager(Form parent, Type splashFormType, bool useFadeIn, bool useFadeOut) { }
        public static void ShowDefaultWaitForm(string caption, string description) { CloseForm(); wait = new Utils.WaitDialogForm(caption, description); }
        public static void ShowDefaultWaitForm() => ShowDefaultWaitForm("Please wait", "Loading ...");
        public static void CloseForm() { wait?.Close(); wait = null; }
        public static void CloseForm(bool throwIfNotOpened) => CloseForm();
        public bool IsSplashFormVisible => wait != null;
        public void ShowWaitForm() => ShowDefaultWaitForm();
        public void CloseWaitForm() => CloseForm();
        public void SetWaitFormCaption(string caption) => wait?.SetCaption(caption);
        public void SetWaitFormDescription(string description) => wait?.SetCaption(description);
    }
}
