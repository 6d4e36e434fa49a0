// Stand-in for DevExpress.Utils.WaitDialogForm of the DevExpress WinForms suite: a small borderless
// "please wait" window, shown (and painted) as soon as it is created, closed by Close/Dispose.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public class WaitDialogForm : Form
    {
        readonly Label title = new Label { Dock = DockStyle.Top, Height = 0, TextAlign = ContentAlignment.MiddleCenter };
        readonly Label text = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        public WaitDialogForm() : this("Loading Data. Please Wait...") { }
        public WaitDialogForm(string caption) : this(caption, "", new Size(260, 50), null) { }
        public WaitDialogForm(string caption, string title) : this(caption, title, new Size(260, 50), null) { }
        public WaitDialogForm(string caption, Size size) : this(caption, "", size, null) { }
        public WaitDialogForm(string caption, string title, Size size) : this(caption, title, size, null) { }

        /// <summary>Shows a wait window: caption in bold above the text, centred on the parent.</summary>
        public WaitDialogForm(string caption, string title, Size size, Form parent)
        {
            FormBorderStyle = FormBorderStyle.None; ShowInTaskbar = false; TopMost = true; ControlBox = false;
            StartPosition = parent != null ? FormStartPosition.Manual : FormStartPosition.CenterScreen;
            Size = size; BackColor = Color.White; Padding = new Padding(2);
            Controls.Add(text); Controls.Add(this.title);
            this.title.Font = new Font(Font, FontStyle.Bold);
            Caption = caption;
            Title = title;
            if (parent != null && !parent.IsDisposed)
            {
                var b = parent.Visible ? parent.Bounds : Screen.PrimaryScreen.WorkingArea;
                Location = new Point(b.X + (b.Width - size.Width) / 2, b.Y + (b.Height - size.Height) / 2);
            }
            Show();
            Refresh();
        }
        /// <summary>The bold first line (the first argument).</summary>
        public string Caption { get => title.Text; set { title.Text = value ?? ""; title.Height = string.IsNullOrEmpty(value) ? 0 : this.title.Font.Height + 8; Refresh(); } }
        /// <summary>The message line (the second argument).</summary>
        public string Title { get => text.Text; set { text.Text = value ?? ""; Refresh(); } }
        public void SetCaption(string newCaption) => Caption = newCaption;
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1);
        }
    }
}
