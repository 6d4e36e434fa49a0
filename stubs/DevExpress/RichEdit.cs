// Stand-in for DevExpress.XtraRichEdit (+ .API.Native) of the DevExpress WinForms suite: a
// RichEditControl is a WinForms RichTextBox; HtmlText is read as text (tags dropped, breaks kept,
// entities decoded) and written as simple HTML paragraphs; Document inserts text at the caret.
using System;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using DevExpress.XtraRichEdit.API.Native;

namespace DevExpress.XtraRichEdit
{
    public enum RichEditViewType { Simple, Draft, PrintLayout, ReadingLayout }
    public enum DocumentLayoutUnit { Document, Twip, Pixel }
    public enum RichEditRulerVisibility { Auto, Visible, Hidden }
    public enum DocumentFormat { Undefined, PlainText, Rtf, Html }

    public class RulerOptions { public RichEditRulerVisibility Visibility { get; set; } }
    public class RichEditControlOptions
    {
        public RulerOptions HorizontalRuler { get; } = new RulerOptions();
        public RulerOptions VerticalRuler { get; } = new RulerOptions();
    }

    public class RichEditControl : UserControl
    {
        internal readonly RichTextBox Box = new RichTextBox { Dock = DockStyle.Fill, BorderStyle = BorderStyle.None, AcceptsTab = true };
        public RichEditControl()
        {
            Controls.Add(Box);
            Document = new Document(this);
            Box.TextChanged += (s, e) => { OnTextChanged(e); ContentChanged?.Invoke(this, EventArgs.Empty); };
            Box.KeyDown += (s, e) => OnKeyDown(e);
            Box.KeyUp += (s, e) => OnKeyUp(e);
            Box.SelectionChanged += (s, e) => SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
        public Document Document { get; }
        public RichEditViewType ActiveViewType { get; set; } = RichEditViewType.PrintLayout;
        public DocumentLayoutUnit LayoutUnit { get; set; }
        public RichEditControlOptions Options { get; } = new RichEditControlOptions();
        public bool ReadOnly { get => Box.ReadOnly; set => Box.ReadOnly = value; }
        public override string Text { get => Box.Text; set => Box.Text = value ?? ""; }
        public string RtfText { get => Box.Rtf; set => Box.Rtf = value; }
        public string HtmlText { get => Html.FromText(Box.Text); set => Box.Text = Html.ToText(value); }
        public bool Modified { get => Box.Modified; set => Box.Modified = value; }
        public event EventHandler ContentChanged, SelectionChanged;
    }

    /// <summary>Plain conversions between HTML and text.</summary>
    internal static class Html
    {
        public static string ToText(string html)
        {
            if (string.IsNullOrEmpty(html)) return "";
            var s = Regex.Replace(html, @"<(head|style|script)[^>]*>.*?</\1>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\r?\n", " ");
            s = Regex.Replace(s, @"<br\s*/?>", "\n", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"</(p|div|li|tr|h[1-6])\s*>", "\n", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"<[^>]+>", "");
            s = WebUtility.HtmlDecode(s).Replace('\u00A0', ' ');
            return string.Join("\n", s.Split('\n').Select(l => l.TrimEnd())).TrimEnd('\n');
        }
        public static string FromText(string text)
        {
            var sb = new StringBuilder("<html><body>");
            foreach (var line in (text ?? "").Replace("\r\n", "\n").Split('\n'))
                sb.Append("<p>").Append(line.Length == 0 ? "&nbsp;" : WebUtility.HtmlEncode(line)).Append("</p>");
            return sb.Append("</body></html>").ToString();
        }
    }
}

namespace DevExpress.XtraRichEdit.API.Native
{
    public class DocumentPosition
    {
        internal DocumentPosition(int p) { Value = p; }
        internal int Value;
        public int ToInt() => Value;
        public override string ToString() => Value.ToString();
    }
    public class DocumentRange
    {
        internal DocumentRange(int start, int length) { Start = new DocumentPosition(start); End = new DocumentPosition(start + length); Length = length; }
        public DocumentPosition Start { get; }
        public DocumentPosition End { get; }
        public int Length { get; }
    }

    /// <summary>The text of a RichEditControl, with the caret and insertion.</summary>
    public class Document
    {
        readonly DevExpress.XtraRichEdit.RichEditControl owner;
        internal Document(DevExpress.XtraRichEdit.RichEditControl o) { owner = o; }
        RichTextBox Box => owner.Box;
        public string Text { get => Box.Text; set => Box.Text = value ?? ""; }
        public string HtmlText { get => owner.HtmlText; set => owner.HtmlText = value; }
        public string RtfText { get => Box.Rtf; set => Box.Rtf = value; }
        public DocumentPosition CaretPosition { get => new DocumentPosition(Box.SelectionStart); set => Box.SelectionStart = value.Value; }
        public DocumentRange Range => new DocumentRange(0, Box.TextLength);
        public DocumentRange Selection => new DocumentRange(Box.SelectionStart, Box.SelectionLength);
        public DocumentPosition CreatePosition(int p) => new DocumentPosition(p);

        /// <summary>Inserts <paramref name="text"/> at <paramref name="pos"/>; the caret goes after it.</summary>
        public DocumentRange InsertText(DocumentPosition pos, string text)
        {
            text = text ?? "";
            int p = Math.Max(0, Math.Min(pos?.Value ?? Box.TextLength, Box.TextLength));
            Box.Select(p, 0);
            Box.SelectedText = text;
            Box.Select(p + text.Length, 0);
            return new DocumentRange(p, text.Length);
        }
        public DocumentRange AppendText(string text) => InsertText(new DocumentPosition(Box.TextLength), text);
        public void Delete(DocumentRange r) { Box.Select(r.Start.Value, r.Length); Box.SelectedText = ""; }
        public void BeginUpdate() { }
        public void EndUpdate() { }
    }
}
