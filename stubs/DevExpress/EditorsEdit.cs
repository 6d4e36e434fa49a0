// Stand-in for the value editors of DevExpress.XtraEditors (ButtonEdit, ComboBoxEdit, LookUpEdit,
// DateEdit, SpinEdit, CheckEdit, RadioGroup, MemoEdit, HyperLinkEdit, PictureEdit, progress bars,
// token edit) and their Repository items, each on the matching WinForms control.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        ScrollBars scroll = ScrollBars.Vertical; bool wrap = true;
        public override BaseEdit CreateEditor() => new MemoEdit();
        public ScrollBars ScrollBars { get => scroll; set { scroll = value; OnPropertiesChanged(); } }
        public bool WordWrap { get => wrap; set { wrap = value; OnPropertiesChanged(); } }
        public bool AcceptsReturn { get; set; } = true;
        public bool AcceptsTab { get; set; }
        public int LinesCount { get; set; }
    }

    public class RepositoryItemComboBox : RepositoryItemPopupBase
    {
        public RepositoryItemComboBox() { Items.Changed = OnPropertiesChanged; }
        public override BaseEdit CreateEditor() => new ComboBoxEdit();
        public new RepositoryItemComboBox Properties => this;
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        public int DropDownRows { get; set; } = 7;
        public bool Sorted { get; set; }
        public bool CycleOnDblClick { get; set; } = true;
        public bool AutoComplete { get; set; } = true;
        public bool UseCtrlScroll { get; set; }
        public bool HotTrackItems { get; set; } = true;
        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;
        protected internal void RaiseSelectedIndexChanged(object s) { if (!IsLockEvents) { SelectedIndexChanged?.Invoke(s, EventArgs.Empty); SelectedValueChanged?.Invoke(s, EventArgs.Empty); } }
        public override string GetDisplayText(FormatInfo format, object editValue) =>
            editValue is ListBoxItem li ? li.ToString() : base.GetDisplayText(format, editValue);
    }

    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        public RepositoryItemImageComboBox() { Items.Changed = OnPropertiesChanged; }
        public override BaseEdit CreateEditor() => new ImageComboBoxEdit();
        public new ImageComboBoxItemCollection Items { get; } = new ImageComboBoxItemCollection();
        public object SmallImages { get; set; }
        public object LargeImages { get; set; }
        public HorzAlignment GlyphAlignment { get; set; }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var i = Items.GetItem(editValue);
            return i != null ? i.ToString() : base.GetDisplayText(format, editValue);
        }
    }

    /// <summary>Settings of editors that pick a row of a data source (LookUpEdit, GridLookUpEdit).</summary>
    public class RepositoryItemLookUpEditBase : RepositoryItemPopupBase
    {
        object dataSource; string displayMember = "", valueMember = "";
        public override BaseEdit CreateEditor() => new LookUpEdit();
        public object DataSource { get => dataSource; set { dataSource = value; OnPropertiesChanged(); } }
        public string DisplayMember { get => displayMember; set { displayMember = value ?? ""; OnPropertiesChanged(); } }
        public string ValueMember { get => valueMember; set { valueMember = value ?? ""; OnPropertiesChanged(); } }
        ProcessNewValueEventHandler processNewValue;
        /// <summary>A handler makes the text box take free text (offered to it on validation).</summary>
        public event ProcessNewValueEventHandler ProcessNewValue { add { processNewValue += value; OnPropertiesChanged(); } remove { processNewValue -= value; OnPropertiesChanged(); } }
        internal bool HasProcessNewValue => processNewValue != null;
        protected internal bool RaiseProcessNewValue(object s, ProcessNewValueEventArgs e) { processNewValue?.Invoke(s, e); return e.Handled; }

        /// <summary>The rows of the data source as a list (DataTable, DataView, DataSet's first table, IList).</summary>
        public IList GetRows()
        {
            object ds = dataSource;
            if (ds is DataSet set) ds = set.Tables.Count > 0 ? set.Tables[0] : null;
            if (ds is DataTable t) return t.DefaultView;
            if (ds is IListSource src) return src.GetList();
            return ds as IList ?? new object[0];
        }
        public static object GetField(object row, string member)
        {
            if (row == null) return null;
            if (string.IsNullOrEmpty(member)) return row;
            if (row is DataRowView rv) return rv.Row.Table.Columns.Contains(member) ? rv[member] : null;
            if (row is DataRow r) return r.Table.Columns.Contains(member) ? r[member] : null;
            var p = TypeDescriptor.GetProperties(row).Find(member, true);
            return p?.GetValue(row);
        }
        public int FindIndexByValue(object value)
        {
            var rows = GetRows();
            for (int i = 0; i < rows.Count; i++)
            {
                var v = GetField(rows[i], ValueMember);
                if (Equals(v, value) || (v != null && value != null && !(value is DBNull) && v.ToString() == value.ToString())) return i;
            }
            return -1;
        }
        public object GetDataSourceRowByKeyValue(object keyValue)
        {
            int i = FindIndexByValue(keyValue);
            return i < 0 ? null : GetRows()[i];
        }
        public object GetDataSourceRowByDisplayValue(object displayValue)
        {
            var rows = GetRows();
            foreach (var r in rows) if (Convert.ToString(GetField(r, DisplayMember)) == Convert.ToString(displayValue)) return r;
            return null;
        }
        public object GetDataSourceValue(string fieldName, int rowIndex)
        {
            var rows = GetRows();
            return rowIndex >= 0 && rowIndex < rows.Count ? GetField(rows[rowIndex], fieldName) : null;
        }
        public object GetKeyValueByDisplayValue(object displayValue) => GetField(GetDataSourceRowByDisplayValue(displayValue), ValueMember);
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue == null || editValue is DBNull) return NullText;
            var row = GetDataSourceRowByKeyValue(editValue);
            return row == null ? Convert.ToString(editValue) : Convert.ToString(GetField(row, DisplayMember));
        }
    }

    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
        public RepositoryItemLookUpEdit() { NullText = "[EditValue is null]"; }
        public new RepositoryItemLookUpEdit Properties => this;
        public override BaseEdit CreateEditor() => new LookUpEdit();
        public LookUpColumnInfoCollection Columns { get; } = new LookUpColumnInfoCollection();
        public bool ShowHeader { get; set; } = true;
        public bool ShowFooter { get; set; } = true;
        public bool ShowLines { get; set; } = true;
        public int DropDownRows { get; set; } = 7;
        public int SortColumnIndex { get; set; }
        public int AutoSearchColumnIndex { get; set; }
        public SearchMode SearchMode { get; set; }
        public BestFitMode BestFitMode { get; set; }
        public bool HotTrackItems { get; set; } = true;
        public bool CaseSensitiveSearch { get; set; }
        public HighlightStyle HighlightedItemStyle { get; set; }

        /// <summary>One column per field of the data source.</summary>
        public void PopulateColumns()
        {
            Columns.Clear();
            var rows = GetRows();
            if (rows is DataView dv) foreach (DataColumn c in dv.Table.Columns) Columns.Add(new LookUpColumnInfo(c.ColumnName, c.Caption));
            else if (rows is ITypedList tl) foreach (PropertyDescriptor p in tl.GetItemProperties(null)) Columns.Add(new LookUpColumnInfo(p.Name));
            OnPropertiesChanged();
        }
    }

    public class RepositoryItemCheckedComboBoxEdit : RepositoryItemPopupBase
    {
        object dataSource; string displayMember = "", valueMember = "";
        public RepositoryItemCheckedComboBoxEdit() { Items.Changed = OnPropertiesChanged; }
        public override BaseEdit CreateEditor() => new CheckedComboBoxEdit();
        /// <summary>The items; with a DataSource, one item per row (ValueMember, DisplayMember).</summary>
        public CheckedListBoxItemCollection Items { get; } = new CheckedListBoxItemCollection();
        public object DataSource { get => dataSource; set { dataSource = value; LoadItems(); } }
        public string DisplayMember { get => displayMember; set { displayMember = value ?? ""; LoadItems(); } }
        public string ValueMember { get => valueMember; set { valueMember = value ?? ""; LoadItems(); } }
        public char SeparatorChar { get; set; } = ',';
        public bool SelectAllItemVisible { get; set; } = true;
        public string SelectAllItemCaption { get; set; } = "(Select All)";
        public int DropDownRows { get; set; } = 7;

        void LoadItems()
        {
            if (dataSource == null) { OnPropertiesChanged(); return; }
            var tmp = new RepositoryItemLookUpEditBase { DataSource = dataSource };
            var l = new List<CheckedListBoxItem>();
            foreach (var r in tmp.GetRows())
                l.Add(new CheckedListBoxItem(RepositoryItemLookUpEditBase.GetField(r, valueMember), Convert.ToString(RepositoryItemLookUpEditBase.GetField(r, displayMember))));
            Items.BeginUpdate(); Items.Clear(); Items.AddRange(l); Items.EndUpdate();
        }
        /// <summary>The values of the checked items joined by SeparatorChar.</summary>
        public string GetCheckedValues()
        {
            var vals = new List<string>();
            foreach (var i in Items) if (i.CheckState == CheckState.Checked) vals.Add(Convert.ToString(i.Value));
            return string.Join(SeparatorChar + " ", vals);
        }
        /// <summary>Checks the items whose values an EditValue names.</summary>
        internal void CheckByValue(object editValue)
        {
            var values = new HashSet<string>();
            if (editValue != null && !(editValue is DBNull)) foreach (var v in editValue.ToString().Split(SeparatorChar)) values.Add(v.Trim());
            foreach (var i in Items) i.CheckState = values.Contains(Convert.ToString(i.Value)) ? CheckState.Checked : CheckState.Unchecked;
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue == null || editValue is DBNull || editValue.ToString() == "") return NullText;
            var shown = new List<string>();
            foreach (var part in editValue.ToString().Split(SeparatorChar))
            {
                var v = part.Trim();
                CheckedListBoxItem it = null;
                foreach (var i in Items) if (Convert.ToString(i.Value) == v) { it = i; break; }
                shown.Add(it != null ? it.ToString() : v);
            }
            return string.Join(SeparatorChar + " ", shown);
        }
    }

    public class RepositoryItemPopupContainerEdit : RepositoryItemPopupBase
    {
        public override BaseEdit CreateEditor() => new PopupContainerEdit();
        public PopupContainerControl PopupControl { get; set; }
        public bool CloseOnLostFocus { get; set; } = true;
        public event QueryResultValueEventHandler QueryResultValue;
        public event QueryDisplayTextEventHandler QueryDisplayText;
        protected internal object RaiseQueryResultValue(object s, object value)
        {
            if (QueryResultValue == null) return value;
            var e = new QueryResultValueEventArgs { Value = value }; QueryResultValue(s, e); return e.Value;
        }
        protected internal string RaiseQueryDisplayText(object s, object value, string text)
        {
            if (QueryDisplayText == null) return text;
            var e = new QueryDisplayTextEventArgs(value, text); QueryDisplayText(s, e); return e.DisplayText;
        }
    }

    public class RepositoryItemDateEdit : RepositoryItemPopupBase
    {
        DateTime min = DateTime.MinValue, max = DateTime.MinValue;
        public override BaseEdit CreateEditor() => new DateEdit();
        public RepositoryItemTimeEdit CalendarTimeProperties { get; } = new RepositoryItemTimeEdit();
        public RepositoryItemTimeEdit VistaTimeProperties => CalendarTimeProperties;
        public DateTime MinValue { get => min; set { min = value; OnPropertiesChanged(); } }
        public DateTime MaxValue { get => max; set { max = value; OnPropertiesChanged(); } }
        public DefaultBoolean VistaDisplayMode { get; set; } = DefaultBoolean.Default;
        public DefaultBoolean VistaEditTime { get; set; } = DefaultBoolean.Default;
        public bool ShowToday { get; set; } = true;
        public bool ShowClear { get; set; } = true;
        public DateTime NullDate { get; set; } = DateTime.MinValue;
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue is DateTime d && (d == NullDate || d == DateTime.MinValue)) return NullText;
            var f = format ?? DisplayFormat;
            if (editValue is DateTime && f.IsEmpty) return ((DateTime)editValue).ToString("d");
            return base.GetDisplayText(format, editValue);
        }
    }

    public class RepositoryItemTimeEdit : RepositoryItemButtonEdit
    {
        public RepositoryItemTimeEdit() { Buttons[0].Kind = ButtonPredefines.Combo; }
        public override BaseEdit CreateEditor() => new TimeEdit();
        public bool Use24HourFormat { get; set; } = true;
        public string TimeFormat { get; set; } = "T";
        public override string GetDisplayText(FormatInfo format, object editValue) =>
            editValue is DateTime d && (format ?? DisplayFormat).IsEmpty ? d.ToString(string.IsNullOrEmpty(Mask.EditMask) ? "T" : Mask.EditMask) : base.GetDisplayText(format, editValue);
    }

    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        decimal min, max, inc = 1; bool isFloat;
        public RepositoryItemSpinEdit() { Buttons.Clear(); Buttons.Add(new EditorButton(ButtonPredefines.SpinUp)); }
        public override BaseEdit CreateEditor() => new SpinEdit();
        public decimal MinValue { get => min; set { min = value; OnPropertiesChanged(); } }
        public decimal MaxValue { get => max; set { max = value; OnPropertiesChanged(); } }
        public decimal Increment { get => inc; set { inc = value; OnPropertiesChanged(); } }
        public bool IsFloatValue { get => isFloat; set { isFloat = value; OnPropertiesChanged(); } }
        public bool AllowNullInput2 { get; set; }
        public SpinStyles SpinStyle { get; set; }
    }
    public enum SpinStyles { Vertical, Horizontal }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = ""; bool allowGrayed;
        public override BaseEdit CreateEditor() => new CheckEdit();
        public string Caption { get => caption; set { caption = value ?? ""; OnPropertiesChanged(); } }
        public bool AllowGrayed { get => allowGrayed; set { allowGrayed = value; OnPropertiesChanged(); } }
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;
        public object ValueGrayed { get; set; }
        public StyleIndeterminate NullStyle { get; set; }
        public CheckStyles CheckStyle { get; set; }
        public int RadioGroupIndex { get; set; } = -1;
        public HorzAlignment GlyphAlignment { get; set; }
        public bool FullFocusRect { get; set; }
        /// <summary>With CheckStyle UserDefined: the images shown for the states.</summary>
        public object Images { get; set; }
        public int ImageIndexChecked { get; set; } = -1;
        public int ImageIndexUnchecked { get; set; } = -1;
        public int ImageIndexGrayed { get; set; } = -1;
        public Image GetStateImage(CheckState s) => CheckStyle != CheckStyles.UserDefined ? null :
            ImageCollection.GetImage(Images, s == CheckState.Checked ? ImageIndexChecked : s == CheckState.Unchecked ? ImageIndexUnchecked : ImageIndexGrayed);
        public event EventHandler CheckedChanged;
        public event EventHandler CheckStateChanged;
        protected internal void RaiseCheckedChanged(object s) { if (!IsLockEvents) CheckedChanged?.Invoke(s, EventArgs.Empty); }
        protected internal void RaiseCheckStateChanged(object s) { if (!IsLockEvents) CheckStateChanged?.Invoke(s, EventArgs.Empty); }

        public CheckState GetStateByValue(object v)
        {
            if (Equals(v, ValueChecked) || (v is bool b && b && ValueChecked is bool)) return CheckState.Checked;
            if (Equals(v, ValueUnchecked) || (v is bool b2 && !b2 && ValueUnchecked is bool)) return CheckState.Unchecked;
            if (v != null && ValueChecked != null && v.ToString() == ValueChecked.ToString()) return CheckState.Checked;
            if (v == null || v is DBNull) return NullStyle == StyleIndeterminate.Unchecked ? CheckState.Unchecked : CheckState.Indeterminate;
            return AllowGrayed ? CheckState.Indeterminate : CheckState.Unchecked;
        }
        public object GetValueByState(CheckState s) => s == CheckState.Checked ? ValueChecked : s == CheckState.Unchecked ? ValueUnchecked : ValueGrayed;
        public override string GetDisplayText(FormatInfo format, object editValue) => GetStateByValue(editValue).ToString();
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        int columns;
        public RepositoryItemRadioGroup() { Items.Changed = OnPropertiesChanged; }
        public override BaseEdit CreateEditor() => new RadioGroup();
        public RadioGroupItemCollection Items { get; } = new RadioGroupItemCollection();
        public int Columns { get => columns; set { columns = value; OnPropertiesChanged(); } }
        public bool EnableFocusRect { get; set; }
        public HorzAlignment GlyphAlignment { get; set; }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            int i = Items.GetItemIndexByValue(editValue);
            return i >= 0 ? Items[i].Description : base.GetDisplayText(format, editValue);
        }
    }

    public class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit
    {
        string caption = "";
        public RepositoryItemHyperLinkEdit() { Buttons.Clear(); }
        public override BaseEdit CreateEditor() => new HyperLinkEdit();
        public string Caption { get => caption; set { caption = value ?? ""; OnPropertiesChanged(); } }
        public KeyShortcut StartKey { get; set; } = new KeyShortcut(Keys.Control | Keys.Enter);
        public Color LinkColor { get; set; } = Color.Blue;
        public Image Image { get; set; }
        public bool SingleClick { get; set; } = true;
        public bool BrowserWindowStyle { get; set; }
        public ShowDropDown ShowDropDown { get; set; }
        public event OpenLinkEventHandler OpenLink;
        protected internal void RaiseOpenLink(object s, OpenLinkEventArgs e) => OpenLink?.Invoke(s, e);
        public override string GetDisplayText(FormatInfo format, object editValue) =>
            caption != "" ? caption : base.GetDisplayText(format, editValue);
    }

    public class RepositoryItemPictureEdit : RepositoryItem
    {
        PictureSizeMode mode;
        public override BaseEdit CreateEditor() => new PictureEdit();
        public PictureSizeMode SizeMode { get => mode; set { mode = value; OnPropertiesChanged(); } }
        public ContentAlignment PictureAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public bool ShowMenu { get; set; } = true;
        public bool ShowZoomSubMenu { get; set; }
        public bool ShowCameraMenuItem { get; set; }
        public int ZoomPercent { get; set; } = 100;
        public int PictureInterpolationMode { get; set; }
        public object PictureStoreMode { get; set; }
        public override string GetDisplayText(FormatInfo format, object editValue) => "";
    }

    public class RepositoryItemProgressBar : RepositoryItem
    {
        int min, max = 100, step = 10;
        public override BaseEdit CreateEditor() => new ProgressBarControl();
        public int Minimum { get => min; set { min = value; OnPropertiesChanged(); } }
        public int Maximum { get => max; set { max = value; OnPropertiesChanged(); } }
        public int Step { get => step; set { step = value; OnPropertiesChanged(); } }
        public bool ShowTitle { get; set; }
        public bool PercentView { get; set; } = true;
        public Color StartColor { get; set; }
        public Color EndColor { get; set; }
        public ProgressViewStyle ProgressViewStyle { get; set; }
        public ProgressKind ProgressKind { get; set; }
    }
    public enum ProgressViewStyle { Broken, Solid }
    public enum ProgressKind { Horizontal, Vertical }

    public class RepositoryItemMarqueeProgressBar : RepositoryItem
    {
        public override BaseEdit CreateEditor() => new MarqueeProgressBarControl();
        public int MarqueeAnimationSpeed { get; set; } = 100;
        public bool ShowTitle { get; set; }
        public bool Stopped { get; set; }
        public Color StartColor { get; set; }
        public Color EndColor { get; set; }
        public ProgressViewStyle ProgressViewStyle { get; set; }
        public ProgressKind ProgressKind { get; set; }
    }

    public class RepositoryItemTokenEdit : RepositoryItemTextEdit
    {
        public RepositoryItemTokenEdit() { Tokens.Changed = OnPropertiesChanged; }
        public override BaseEdit CreateEditor() => new TokenEdit();
        public TokenEditTokenCollection Tokens { get; } = new TokenEditTokenCollection();
        public List<string> Separators { get; } = new List<string>();
        public TokenEditMode EditMode { get; set; }
        public TokenEditDropDownShowMode DropDownShowMode { get; set; }
        public TokenEditAutoHeightMode AutoHeightMode { get; set; }
        public int MaxExpandLines { get; set; }
        public event TokenEditValidateTokenEventHandler ValidateToken;
        protected internal void RaiseValidateToken(object s, TokenEditValidateTokenEventArgs e) => ValidateToken?.Invoke(s, e);
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue == null || editValue is DBNull || editValue.ToString() == "") return "";
            var shown = new List<string>();
            foreach (var v in editValue.ToString().Split(','))
            {
                var t = Tokens.Find(x => Convert.ToString(x.Value) == v.Trim());
                shown.Add(t != null ? t.Description : v.Trim());
            }
            return string.Join("; ", shown);
        }
    }
}

namespace DevExpress.XtraEditors
{
    public enum TokenEditMode { Default, Manual, TokenList }
    public enum TokenEditDropDownShowMode { Default, Regular, Outlook }
    public enum TokenEditAutoHeightMode { Default, Expand, RestrictedExpand }

    public class TokenEditToken
    {
        public TokenEditToken() { }
        public TokenEditToken(object value) { Value = value; Description = Convert.ToString(value); }
        public TokenEditToken(string description, object value) { Description = description; Value = value; }
        public string Description { get; set; }
        public object Value { get; set; }
        public override bool Equals(object obj) => obj is TokenEditToken t && Equals(Convert.ToString(t.Value), Convert.ToString(Value));
        public override int GetHashCode() => Convert.ToString(Value).GetHashCode();
        public override string ToString() => Description;
    }
    public class TokenEditTokenCollection : List<TokenEditToken>
    {
        internal Action Changed;
        public new void Add(TokenEditToken t) { base.Add(t); Changed?.Invoke(); }
        public new void Clear() { base.Clear(); Changed?.Invoke(); }
        public new bool Remove(TokenEditToken t) { bool r = base.Remove(t); Changed?.Invoke(); return r; }
        public void AddToken(string description, object value) => Add(new TokenEditToken(description, value));
    }
    public class TokenEditValidateTokenEventArgs : EventArgs
    {
        public TokenEditValidateTokenEventArgs(string description) { Description = description; Value = description; }
        public string Description { get; }
        public object Value { get; set; }
        public bool IsValid { get; set; }
    }
    public delegate void TokenEditValidateTokenEventHandler(object sender, TokenEditValidateTokenEventArgs e);

    public class QueryResultValueEventArgs : EventArgs { public object Value { get; set; } }
    public delegate void QueryResultValueEventHandler(object sender, QueryResultValueEventArgs e);
    public class QueryDisplayTextEventArgs : EventArgs
    {
        public QueryDisplayTextEventArgs(object value, string text) { EditValue = value; DisplayText = text; }
        public object EditValue { get; }
        public string DisplayText { get; set; }
    }
    public delegate void QueryDisplayTextEventHandler(object sender, QueryDisplayTextEventArgs e);

    /// <summary>A text editor with buttons at its side (ButtonClick raised when one is clicked).</summary>
    public class ButtonEdit : TextEdit
    {
        readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty };
        public ButtonEdit()
        {
            Controls.Add(buttonPanel);
            Box.BringToFront();
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemButtonEdit();
        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)PropertiesCore;
        public event ButtonPressedEventHandler ButtonClick { add => Properties.ButtonClick += value; remove => Properties.ButtonClick -= value; }
        public event ButtonPressedEventHandler ButtonPressed { add => Properties.ButtonPressed += value; remove => Properties.ButtonPressed -= value; }
        /// <summary>Raises ButtonClick for a button, as a click on it does.</summary>
        public virtual void PerformClick(EditorButton button) => Properties.RaiseButtonClick(this, new ButtonPressedEventArgs(button));

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (buttonPanel == null) return;
            var p = Properties;
            Box.ReadOnly = p.ReadOnly || p.TextEditStyle == TextEditStyles.DisableTextEditor;
            Box.Visible = p.TextEditStyle != TextEditStyles.HideTextEditor;
            if (p.TextEditStyle == TextEditStyles.HideTextEditor) buttonPanel.Dock = DockStyle.Fill;
            buttonPanel.Controls.Clear();
            foreach (var b in p.Buttons)
            {
                if (!b.Visible) continue;
                var eb = b;
                var btn = new EditorButtonControl(b)
                {
                    Image = b.Image, Enabled = b.Enabled && !p.ReadOnly, Margin = Padding.Empty,
                    Width = b.Width > 0 ? b.Width : (b.Caption.Length > 3 ? TextRenderer.MeasureText(b.Caption, Font).Width + 10 : 20),
                    Height = Math.Max(Height, 18), TabStop = false, Tag = b
                };
                if (p.TextEditStyle == TextEditStyles.HideTextEditor) btn.Dock = DockStyle.Fill;
                btn.Click += (s, e) => OnEditorButtonClick(eb);
                buttonPanel.Controls.Add(btn);
            }
        }
        protected virtual void OnEditorButtonClick(EditorButton b) => PerformClick(b);

        /// <summary>One side button: an arrow for the drop-down and spin kinds, else its caption.</summary>
        class EditorButtonControl : Button
        {
            readonly EditorButton button;
            public EditorButtonControl(EditorButton b) { button = b; Padding = Padding.Empty; }
            int Arrow => button.Kind == ButtonPredefines.Combo || button.Kind == ButtonPredefines.DropDown || button.Kind == ButtonPredefines.Down || button.Kind == ButtonPredefines.SpinDown ? 1 :
                button.Kind == ButtonPredefines.SpinUp || button.Kind == ButtonPredefines.Up ? -1 : 0;
            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                if (Image != null) return;
                if (Arrow == 0)
                {
                    TextRenderer.DrawText(e.Graphics, button.GetCaption(), Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
                    return;
                }
                int cx = Width / 2, cy = Height / 2;
                var pts = Arrow > 0 ? new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) } : new[] { new Point(cx - 4, cy + 2), new Point(cx + 4, cy + 2), new Point(cx, cy - 2) };
                e.Graphics.FillPolygon(Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText, pts);
            }
        }
    }

    /// <summary>The window a popup editor drops down: three frame parts, then the content panel
    /// (Controls(3)) that holds the popup control.</summary>
    public class PopupContainerForm : Form
    {
        public PopupContainerForm(Control content)
        {
            FormBorderStyle = FormBorderStyle.None; ShowInTaskbar = false; StartPosition = FormStartPosition.Manual; KeyPreview = true;
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 28, FlowDirection = FlowDirection.RightToLeft };
            OkButton = new Button { Text = "OK", Width = 60 }; CancelButtonControl = new Button { Text = "Cancel", Width = 60 };
            buttons.Controls.Add(CancelButtonControl); buttons.Controls.Add(OkButton);
            buttons.Visible = false;
            Controls.Add(buttons);
            Controls.Add(new Panel { Dock = DockStyle.Top, Height = 1, BackColor = SystemColors.ControlDark });
            Controls.Add(new Panel { Dock = DockStyle.Left, Width = 1, BackColor = SystemColors.ControlDark });
            // The content panel stays Controls(3) (code reaches the popup control there), so it is
            // placed in OnLayout rather than docked.
            ContentPanel = new Panel { BorderStyle = BorderStyle.FixedSingle };
            Controls.Add(ContentPanel);
            if (content != null) { content.Dock = DockStyle.Fill; content.Visible = true; ContentPanel.Controls.Add(content); }
        }
        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (ContentPanel == null) return;
            int bottom = Controls[0].Visible ? Controls[0].Height : 0;
            ContentPanel.Bounds = new Rectangle(1, 1, Math.Max(0, ClientSize.Width - 1), Math.Max(0, ClientSize.Height - 1 - bottom));
        }
        public Panel ContentPanel { get; }
        public Button OkButton { get; }
        public Button CancelButtonControl { get; }
        protected override bool ShowWithoutActivation => false;
    }

    /// <summary>An editor with a drop-down window (PopupContainerForm).</summary>
    public abstract class PopupBaseEdit : ButtonEdit, Utils.Win.IPopupControl
    {
        PopupContainerForm popup;
        protected PopupBaseEdit() { }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupBase();
        public new RepositoryItemPopupBase Properties => (RepositoryItemPopupBase)PropertiesCore;
        public event EventHandler Popup { add => Properties.Popup += value; remove => Properties.Popup -= value; }
        public event CancelEventHandler QueryPopUp { add => Properties.QueryPopUp += value; remove => Properties.QueryPopUp -= value; }
        public event CloseUpEventHandler CloseUp { add => Properties.CloseUp += value; remove => Properties.CloseUp -= value; }
        public event ClosedEventHandler Closed { add => Properties.Closed += value; remove => Properties.Closed -= value; }
        public bool IsPopupOpen => popup != null && popup.Visible;
        public Form PopupWindow => popup ?? (popup = CreatePopupForm());
        protected abstract Control CreatePopupContent();
        /// <summary>The value the popup holds when it is closed with OK.</summary>
        protected virtual object GetPopupValue() => EditValue;
        protected virtual bool ShowOkCancel => false;

        PopupContainerForm CreatePopupForm()
        {
            var f = new PopupContainerForm(CreatePopupContent());
            f.Controls[0].Visible = ShowOkCancel;
            f.OkButton.Click += (s, e) => ClosePopup(PopupCloseMode.ButtonClick, true);
            f.CancelButtonControl.Click += (s, e) => ClosePopup(PopupCloseMode.Cancel, false);
            f.Deactivate += (s, e) => { if (f.Visible) ClosePopup(PopupCloseMode.Normal, true); };
            f.KeyDown += (s, e) => { if (e.KeyCode == Keys.Escape) ClosePopup(PopupCloseMode.Cancel, false); else if (e.KeyCode == Keys.Enter) ClosePopup(PopupCloseMode.Normal, true); };
            return f;
        }

        public virtual void ShowPopup()
        {
            if (Properties.ReadOnly || IsPopupOpen || !Properties.RaiseQueryPopUp(this)) return;
            var f = (PopupContainerForm)PopupWindow;
            BeforePopup(f);
            var size = Properties.PopupFormSize.Width > 0 ? Properties.PopupFormSize : new Size(Math.Max(Width, 150), 200);
            f.Size = new Size(Math.Max(size.Width, Width), size.Height);
            f.Location = PointToScreen(new Point(0, Height));
            f.Show(FindForm());
            Properties.RaisePopup(this);
        }
        protected virtual void BeforePopup(PopupContainerForm f) { }
        public void ClosePopup() => ClosePopup(PopupCloseMode.Normal, true);
        public void CancelPopup() => ClosePopup(PopupCloseMode.Cancel, false);
        protected void ClosePopup(PopupCloseMode mode, bool accept)
        {
            if (!IsPopupOpen) return;
            var e = new CloseUpEventArgs(GetPopupValue(), accept);
            Properties.RaiseCloseUp(this, e);
            popup.Hide();
            if (e.AcceptValue) EditValue = e.Value;
            OnPopupClosed(e.AcceptValue);
            Properties.RaiseClosed(this, new ClosedEventArgs(mode));
        }
        protected virtual void OnPopupClosed(bool accepted) { }
        protected override void OnEditorButtonClick(EditorButton b)
        {
            base.OnEditorButtonClick(b);
            if (b.Kind == ButtonPredefines.Combo || b.Kind == ButtonPredefines.DropDown) { if (IsPopupOpen) ClosePopup(); else ShowPopup(); }
        }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (!e.Handled && (e.KeyCode == Keys.F4 || (e.Alt && e.KeyCode == Keys.Down))) { ShowPopup(); e.Handled = true; }
        }
        protected override void Dispose(bool disposing) { if (disposing) popup?.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>Base of the list editors on a WinForms ComboBox: items, SelectedIndex/EditValue.</summary>
    public abstract class ComboEditBase : BaseEdit
    {
        protected readonly ComboBox Combo = new StickyComboBox { IntegralHeight = false };
        /// <summary>Mono's ComboBox closes its open list on Enter without taking the highlighted item
        /// (the selection falls back to the first item): the item highlighted at Enter is selected.</summary>
        class StickyComboBox : ComboBox
        {
            static readonly System.Reflection.FieldInfo listField = typeof(ComboBox).GetField("listbox_ctrl", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            int Highlighted()
            {
                var list = listField?.GetValue(this);
                var prop = list?.GetType().GetProperty("HighlightedIndex", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance);
                return prop != null && prop.GetValue(list) is int i ? i : -1;
            }
            protected override void OnKeyDown(KeyEventArgs e)
            {
                int h = e.KeyCode == Keys.Enter && DroppedDown ? Highlighted() : -1;
                base.OnKeyDown(e);
                if (h >= 0 && h < Items.Count && SelectedIndex != h) SelectedIndex = h;
            }
        }
        protected ComboEditBase()
        {
            Combo.SelectedIndexChanged += (s, e) => { if (!Updating) { Updating = true; try { SetEditValue(Combo.SelectedItem, false); } finally { Updating = false; } RaiseSelectedIndexChanged(); } };
            Combo.TextChanged += (s, e) => { if (!Updating && Combo.DropDownStyle == ComboBoxStyle.DropDown && Combo.SelectedIndex < 0) { Updating = true; try { SetEditValue(Combo.Text, false); } finally { Updating = false; } } };
            Inner = Combo;
            OnPropertiesChanged();
        }
        RepositoryItemPopupBase PopupProperties => (RepositoryItemPopupBase)PropertiesCore;
        public event EventHandler SelectedIndexChanged;
        public event EventHandler SelectedValueChanged;
        int lastIndex = -1;
        void RaiseSelectedIndexChanged()
        {
            if (Combo.SelectedIndex == lastIndex) return;
            lastIndex = Combo.SelectedIndex;
            if (PropertiesCore.IsLockEvents) return;
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            SelectedValueChanged?.Invoke(this, EventArgs.Empty);
            (PropertiesCore as RepositoryItemComboBox)?.RaiseSelectedIndexChanged(this);
        }
        protected abstract IList ItemList { get; }
        protected virtual int DropDownRows => 7;
        protected virtual bool AllowFreeText => PopupProperties.TextEditStyle == TextEditStyles.Standard;

        public int SelectedIndex
        {
            get => Combo.SelectedIndex;
            set
            {
                if (value < -1 || value >= ItemList.Count) value = -1;
                EditValue = value < 0 ? null : ItemValue(ItemList[value]);
            }
        }
        public object SelectedItem
        {
            get => Combo.SelectedIndex < 0 ? EditValue : ItemList[Combo.SelectedIndex];
            set => EditValue = ItemValue(value);
        }
        protected virtual object ItemValue(object item) => item;
        protected virtual int IndexOfValue(object value)
        {
            var items = ItemList;
            for (int i = 0; i < items.Count; i++) if (Equals(ItemValue(items[i]), value)) return i;
            if (value != null) for (int i = 0; i < items.Count; i++) if (Convert.ToString(ItemValue(items[i])) == value.ToString()) return i;
            return -1;
        }

        protected override void UpdateDisplay()
        {
            if (Updating) return;
            Updating = true;
            try
            {
                int i = IndexOfValue(EditValue);
                Combo.SelectedIndex = i;
                if (i < 0) Combo.Text = EditValue == null || EditValue is DBNull ? "" : Convert.ToString(EditValue);
            }
            finally { Updating = false; }
            RaiseSelectedIndexChanged();
        }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = PopupProperties;
            Combo.DropDownStyle = AllowFreeText ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            Combo.Enabled = !p.ReadOnly && p.Enabled && Enabled;
            Combo.MaxDropDownItems = Math.Max(1, DropDownRows);
            Combo.FlatStyle = p.BorderStyle == BorderStyles.NoBorder || p.BorderStyle == BorderStyles.Flat ? FlatStyle.Flat : FlatStyle.Standard;
            RefreshItems();
        }
        protected void RefreshItems()
        {
            Updating = true;
            try
            {
                Combo.BeginUpdate();
                Combo.Items.Clear();
                foreach (var i in ItemList) Combo.Items.Add(i ?? "");
                Combo.EndUpdate();
                int idx = IndexOfValue(EditValue);
                Combo.SelectedIndex = idx;
                if (idx < 0 && Combo.DropDownStyle == ComboBoxStyle.DropDown) Combo.Text = Convert.ToString(EditValue);
            }
            finally { Updating = false; }
        }
        /// <summary>The shown text; a value that is no item (which a drop-down list can't show) still reads back.</summary>
        public override string Text
        {
            get => Combo.SelectedIndex >= 0 || Combo.DropDownStyle == ComboBoxStyle.DropDown ? Combo.Text : EditValue == null || EditValue is DBNull ? "" : Convert.ToString(EditValue);
            set => EditValue = value;
        }
        public void ShowPopup() => Combo.DroppedDown = true;
        public void ClosePopup() => Combo.DroppedDown = false;
        public bool IsPopupOpen => Combo.DroppedDown;
        public override void SelectAll() => Combo.SelectAll();
    }

    /// <summary>A combo box: Properties.Items, SelectedIndex/SelectedItem/EditValue.</summary>
    public class ComboBoxEdit : ComboEditBase
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemComboBox();
        public new RepositoryItemComboBox Properties => (RepositoryItemComboBox)PropertiesCore;
        protected override IList ItemList => Properties.Items;
        protected override int DropDownRows => Properties.DropDownRows;
    }

    /// <summary>A combo box of ImageComboBoxItems (value, description, image).</summary>
    public class ImageComboBoxEdit : ComboBoxEdit
    {
        public ImageComboBoxEdit()
        {
            Combo.DrawMode = DrawMode.OwnerDrawFixed;
            Combo.DrawItem += DrawItem;
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemImageComboBox();
        public new RepositoryItemImageComboBox Properties => (RepositoryItemImageComboBox)PropertiesCore;
        protected override IList ItemList => Properties.Items;
        protected override object ItemValue(object item) => item is ImageComboBoxItem i ? i.Value : item;
        public new ImageComboBoxItem SelectedItem
        {
            get => SelectedIndex < 0 ? null : Properties.Items[SelectedIndex];
            set => EditValue = value?.Value;
        }
        void DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Properties.Items.Count) return;
            var item = Properties.Items[e.Index];
            int x = e.Bounds.X + 2;
            var img = ImageCollection.GetImage(Properties.SmallImages, item.ImageIndex);
            if (img != null) { e.Graphics.DrawImage(img, new Rectangle(x, e.Bounds.Y + (e.Bounds.Height - 16) / 2, 16, 16)); x += 19; }
            TextRenderer.DrawText(e.Graphics, item.ToString(), e.Font, new Point(x, e.Bounds.Y + 1), e.ForeColor);
        }
    }

    /// <summary>Picks a row of Properties.DataSource: shows DisplayMember, EditValue is ValueMember.</summary>
    public class LookUpEditBase : ComboEditBase
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemLookUpEdit();
        public new RepositoryItemLookUpEditBase Properties => (RepositoryItemLookUpEditBase)PropertiesCore;
        protected override IList ItemList => Properties.GetRows();
        protected override object ItemValue(object row) => RepositoryItemLookUpEditBase.GetField(row, Properties.ValueMember);
        protected internal override void OnPropertiesChanged()
        {
            Combo.DisplayMember = "";
            base.OnPropertiesChanged();
        }
        /// <summary>The value is always a row's key: free text only where ProcessNewValue takes it.</summary>
        protected override bool AllowFreeText => base.AllowFreeText && Properties.HasProcessNewValue;
        protected override void UpdateDisplay()
        {
            base.UpdateDisplay();
            if (Combo.SelectedIndex < 0 && Combo.DropDownStyle == ComboBoxStyle.DropDownList) Combo.Text = "";
        }
        public override string Text { get => SelectedIndex < 0 ? (EditValue == null || EditValue is DBNull ? "" : Convert.ToString(EditValue)) : Convert.ToString(RepositoryItemLookUpEditBase.GetField(ItemList[SelectedIndex], Properties.DisplayMember)); set => EditValue = Properties.GetKeyValueByDisplayValue(value) ?? value; }
        /// <summary>A field of the selected row.</summary>
        public object GetColumnValue(string fieldName) => SelectedIndex < 0 ? null : RepositoryItemLookUpEditBase.GetField(ItemList[SelectedIndex], fieldName);
        public object GetSelectedDataRow() => SelectedIndex < 0 ? null : ItemList[SelectedIndex];
        public int ItemIndex { get => SelectedIndex; set => SelectedIndex = value; }

        protected void InitCombo()
        {
            Combo.Format += (s, e) => e.Value = Convert.ToString(RepositoryItemLookUpEditBase.GetField(e.ListItem, Properties.DisplayMember));
            Combo.FormattingEnabled = true;
        }
        public LookUpEditBase() { InitCombo(); }
    }

    public class LookUpEdit : LookUpEditBase
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemLookUpEdit();
        public new RepositoryItemLookUpEdit Properties => (RepositoryItemLookUpEdit)PropertiesCore;
        protected override int DropDownRows => Properties.DropDownRows;
        public event ProcessNewValueEventHandler ProcessNewValue { add => Properties.ProcessNewValue += value; remove => Properties.ProcessNewValue -= value; }
        protected override void OnValidating(CancelEventArgs e)
        {
            // A typed text that is no row's display text is offered to ProcessNewValue.
            if (Combo.DropDownStyle == ComboBoxStyle.DropDown && Combo.SelectedIndex < 0 && Combo.Text != "")
            {
                var a = new ProcessNewValueEventArgs(Combo.Text);
                if (Properties.RaiseProcessNewValue(this, a)) { RefreshItems(); EditValue = Properties.GetKeyValueByDisplayValue(a.DisplayValue) ?? a.DisplayValue; }
            }
            base.OnValidating(e);
        }
    }

    /// <summary>A combo box with a checked list: EditValue is the checked values joined by SeparatorChar.</summary>
    public class CheckedComboBoxEdit : PopupBaseEdit
    {
        CheckedListBoxControl list;
        CheckState[] before;
        public CheckedComboBoxEdit() { Box.ReadOnly = true; }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemCheckedComboBoxEdit();
        public new RepositoryItemCheckedComboBoxEdit Properties => (RepositoryItemCheckedComboBoxEdit)PropertiesCore;
        protected override bool ShowOkCancel => true;
        protected override Control CreatePopupContent() => list = new CheckedListBoxControl { CheckOnClick = true };
        /// <summary>The list shows Properties.Items themselves, checked as EditValue says.</summary>
        protected override void BeforePopup(PopupContainerForm f)
        {
            Properties.CheckByValue(EditValue);
            before = new CheckState[Properties.Items.Count];
            for (int i = 0; i < before.Length; i++) before[i] = Properties.Items[i].CheckState;
            list.Items.Clear();
            list.Items.AddRange(Properties.Items);
        }
        protected override object GetPopupValue() => Properties.GetCheckedValues();
        protected override void OnPopupClosed(bool accepted)
        {
            if (!accepted && before != null && before.Length == Properties.Items.Count)
                for (int i = 0; i < before.Length; i++) Properties.Items[i].CheckState = before[i];
        }
        protected override void UpdateDisplay() { Properties.CheckByValue(EditValue); base.UpdateDisplay(); }
        protected override string DisplayTextFor(object value) => Properties.GetDisplayText(null, value);
        public void SetEditValue(object value) => EditValue = value;
        public void CheckAll() { foreach (var i in Properties.Items) i.CheckState = CheckState.Checked; EditValue = Properties.GetCheckedValues(); }
        /// <summary>Takes the items' check states (set by code) into EditValue.</summary>
        public void RefreshEditValue() => EditValue = Properties.GetCheckedValues();
    }

    /// <summary>The panel a PopupContainerEdit drops down.</summary>
    public class PopupContainerControl : PanelControl
    {
        public PopupContainerControl() { Visible = false; }
        public PopupContainerEdit OwnerEdit { get; internal set; }
    }

    /// <summary>An editor that drops down a PopupContainerControl.</summary>
    public class PopupContainerEdit : PopupBaseEdit
    {
        Control oldParent;
        public PopupContainerEdit() { Box.ReadOnly = true; }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupContainerEdit();
        public new RepositoryItemPopupContainerEdit Properties => (RepositoryItemPopupContainerEdit)PropertiesCore;
        public event QueryResultValueEventHandler QueryResultValue { add => Properties.QueryResultValue += value; remove => Properties.QueryResultValue -= value; }
        public event QueryDisplayTextEventHandler QueryDisplayText { add => Properties.QueryDisplayText += value; remove => Properties.QueryDisplayText -= value; }
        protected override Control CreatePopupContent() => null;
        protected override void BeforePopup(PopupContainerForm f)
        {
            var pc = Properties.PopupControl;
            if (pc == null) return;
            pc.OwnerEdit = this;
            if (pc.Parent != f.ContentPanel) { oldParent = pc.Parent; var sz = pc.Size; f.ContentPanel.Controls.Add(pc); pc.Dock = DockStyle.Fill; if (Properties.PopupFormSize.Width <= 0) Properties.PopupFormSize = new Size(sz.Width, sz.Height + 2); }
            pc.Visible = true;
        }
        protected override object GetPopupValue() => Properties.RaiseQueryResultValue(this, EditValue);
        protected override string DisplayTextFor(object value) => Properties.RaiseQueryDisplayText(this, value, base.DisplayTextFor(value));
    }

    /// <summary>A date box: typed text is taken (parsed in the culture) when the box is left or Enter is
    /// pressed; the drop-down is a month of day buttons with Today and Clear (Mono's DateTimePicker
    /// and MonthCalendar neither take typed dates nor draw their days).</summary>
    public class DateEdit : PopupBaseEdit
    {
        CalendarPanel calendar;
        object picked;
        public DateEdit()
        {
            Box.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) TakeText(); };
            Box.Leave += (s, e) => TakeText();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemDateEdit();
        public new RepositoryItemDateEdit Properties => (RepositoryItemDateEdit)PropertiesCore;
        public DateTime DateTime
        {
            get => EditValue is DateTime d ? d : DateTime.TryParse(Convert.ToString(EditValue), out var p) ? p : DateTime.MinValue;
            set => EditValue = value;
        }
        public event EventHandler DateTimeChanged { add => EditValueChanged += value; remove => EditValueChanged -= value; }
        public override object EditValue
        {
            get => base.EditValue;
            set => base.EditValue = value is string s && DateTime.TryParse(s, out var d) ? d : value is string s2 && s2 == "" ? null : value;
        }
        protected override bool ValueFollowsTyping => false;
        bool WithTime => Properties.VistaEditTime == DefaultBoolean.True;

        /// <summary>The typed text becomes the value: blank clears it, a date the culture reads sets it,
        /// anything else shows the value again.</summary>
        void TakeText()
        {
            if (Properties.ReadOnly || Box.Text == DisplayTextFor(EditValue)) return;
            string t = Box.Text.Trim();
            if (t.Length == 0) EditValue = null;
            else if (TryParse(t, out var d)) EditValue = WithTime ? d : d.Date;
            else UpdateDisplay();
        }
        bool TryParse(string t, out DateTime d)
        {
            var c = CultureInfo.CurrentCulture;
            string f = Pattern();
            return DateTime.TryParseExact(t, f, c, DateTimeStyles.AllowWhiteSpaces, out d) || DateTime.TryParse(t, c, DateTimeStyles.AllowWhiteSpaces, out d);
        }
        /// <summary>The format shown: DisplayFormat, else EditFormat, else the short date ("g" with time); a
        /// one-letter standard format is expanded to the culture's pattern.</summary>
        string Pattern()
        {
            var f = Properties.DisplayFormat.IsEmpty ? Properties.EditFormat : Properties.DisplayFormat;
            string fmt = f.FormatString ?? "";
            if (fmt.StartsWith("{0:") && fmt.EndsWith("}")) fmt = fmt.Substring(3, fmt.Length - 4);
            if (fmt.Length == 0) fmt = WithTime ? "g" : "d";
            return fmt.Length == 1 ? CultureInfo.CurrentCulture.DateTimeFormat.GetAllDateTimePatterns(fmt[0])[0] : fmt;
        }
        protected override string DisplayTextFor(object value)
        {
            if (!(value is DateTime d)) return value == null || value is DBNull ? "" : Convert.ToString(value);
            if (d == DateTime.MinValue || d == Properties.NullDate) return "";
            return d.ToString(Pattern(), CultureInfo.CurrentCulture);
        }
        protected override void OnValidating(CancelEventArgs e) { TakeText(); base.OnValidating(e); }
        public override string Text { get => Box.Text; set => EditValue = value; }

        protected override Control CreatePopupContent()
        {
            calendar = new CalendarPanel();
            calendar.Picked += v => { picked = v; ClosePopup(PopupCloseMode.Normal, true); };
            return calendar;
        }
        protected override void BeforePopup(PopupContainerForm f)
        {
            TakeText();
            picked = EditValue;
            var p = Properties;
            calendar.Show(EditValue is DateTime d && d != DateTime.MinValue ? d : DateTime.Today, p.MinValue, p.MaxValue, p.ShowToday, p.ShowClear);
        }
        public override void ShowPopup()
        {
            base.ShowPopup();
            if (IsPopupOpen) PopupWindow.Size = new Size(Math.Max(PopupWindow.Width, 230), Math.Max(PopupWindow.Height, 220));
        }
        protected override object GetPopupValue() => picked is DateTime d && WithTime && EditValue is DateTime old ? d.Date + old.TimeOfDay : picked;
        protected override void OnPopupClosed(bool accepted) => Box.Focus();

        /// <summary>The drop-down: month caption with previous/next, the days of the month, Today and Clear.</summary>
        class CalendarPanel : Panel
        {
            readonly Label caption = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
            readonly TableLayoutPanel days = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 7, RowCount = 7 };
            readonly Button today = new Button { Text = "Today", AutoSize = true }, clear = new Button { Text = "Clear", AutoSize = true };
            DateTime month, selected, min, max;
            public event Action<object> Picked;
            public CalendarPanel()
            {
                var head = new TableLayoutPanel { Dock = DockStyle.Top, Height = 26, ColumnCount = 3 };
                head.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 28)); head.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100)); head.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 28));
                var prev = new Button { Text = "<", Dock = DockStyle.Fill, TabStop = false }; var next = new Button { Text = ">", Dock = DockStyle.Fill, TabStop = false };
                prev.Click += (s, e) => Fill(month.AddMonths(-1)); next.Click += (s, e) => Fill(month.AddMonths(1));
                head.Controls.Add(prev, 0, 0); head.Controls.Add(caption, 1, 0); head.Controls.Add(next, 2, 0);
                for (int i = 0; i < 7; i++) { days.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / 7)); days.RowStyles.Add(new RowStyle(SizeType.Percent, 100f / 7)); }
                var foot = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 30, FlowDirection = FlowDirection.RightToLeft };
                today.Click += (s, e) => Picked?.Invoke(DateTime.Today);
                clear.Click += (s, e) => Picked?.Invoke(null);
                foot.Controls.Add(clear); foot.Controls.Add(today);
                Controls.Add(days); Controls.Add(foot); Controls.Add(head);
            }
            public void Show(DateTime value, DateTime min, DateTime max, bool showToday, bool showClear)
            {
                selected = value.Date; this.min = min; this.max = max;
                today.Visible = showToday; clear.Visible = showClear;
                Fill(value);
            }
            bool Allowed(DateTime d) => (min == DateTime.MinValue || d >= min.Date) && (max == DateTime.MinValue || d <= max.Date);
            void Fill(DateTime m)
            {
                var fmt = CultureInfo.CurrentCulture.DateTimeFormat;
                month = new DateTime(m.Year, m.Month, 1);
                caption.Text = month.ToString("MMMM yyyy", CultureInfo.CurrentCulture);
                days.SuspendLayout();
                foreach (Control c in days.Controls) c.Dispose();
                days.Controls.Clear();
                int first = (int)fmt.FirstDayOfWeek;
                for (int i = 0; i < 7; i++) days.Controls.Add(new Label { Text = fmt.ShortestDayNames[(first + i) % 7], Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter, Margin = Padding.Empty }, i, 0);
                int offset = ((int)month.DayOfWeek - first + 7) % 7;
                for (int day = 1; day <= DateTime.DaysInMonth(month.Year, month.Month); day++)
                {
                    var d = month.AddDays(day - 1);
                    int cell = offset + day - 1;
                    var b = new Button { Text = day.ToString(), Dock = DockStyle.Fill, Margin = Padding.Empty, FlatStyle = FlatStyle.Flat, Enabled = Allowed(d), Tag = d };
                    b.FlatAppearance.BorderSize = d == selected ? 1 : 0;
                    if (d == DateTime.Today) b.ForeColor = Color.Red;
                    b.Click += (s, e) => Picked?.Invoke(d);
                    days.Controls.Add(b, cell % 7, 1 + cell / 7);
                }
                days.ResumeLayout();
            }
        }
    }

    public class TimeEdit : BaseEdit
    {
        readonly DateTimePicker picker = new DateTimePicker { Format = DateTimePickerFormat.Time, ShowUpDown = true };
        public TimeEdit()
        {
            picker.ValueChanged += (s, e) => { if (!Updating) { Updating = true; try { SetEditValue(picker.Value, false); } finally { Updating = false; } } };
            Inner = picker;
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemTimeEdit();
        public new RepositoryItemTimeEdit Properties => (RepositoryItemTimeEdit)PropertiesCore;
        public DateTime Time { get => EditValue is DateTime d ? d : picker.Value; set => EditValue = value; }
        protected override void UpdateDisplay()
        {
            bool was = Updating; Updating = true;
            try { if (EditValue is DateTime d && d > picker.MinDate) picker.Value = d; else if (TimeSpan.TryParse(Convert.ToString(EditValue), out var t)) picker.Value = DateTime.Today + t; }
            finally { Updating = was; }
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            picker.Enabled = !Properties.ReadOnly && Enabled;
            // The edit mask (else the display format, else the culture's long time) is the shown format.
            string f = Properties.Mask.EditMask;
            if (string.IsNullOrEmpty(f)) f = Properties.DisplayFormat.FormatString;
            if (string.IsNullOrEmpty(f)) f = Properties.TimeFormat;
            if (f.Length == 1) f = CultureInfo.CurrentCulture.DateTimeFormat.GetAllDateTimePatterns(f[0])[0];
            picker.Format = DateTimePickerFormat.Custom;
            picker.CustomFormat = f;
        }
    }

    public class SpinEdit : BaseEdit
    {
        readonly NumericUpDown spin = new NumericUpDown();
        public SpinEdit()
        {
            // Mono does not repaint the box's text when the value changes while another control has focus.
            spin.ValueChanged += (s, e) => { spin.Invalidate(true); if (!Updating) { Updating = true; try { SetEditValue(spin.Value, false); } finally { Updating = false; } } };
            spin.KeyPress += (s, e) =>
            {
                if (char.IsControl(e.KeyChar) || spin.ReadOnly) return;
                if (!Properties.Mask.IsAllowed(spin.Text + e.KeyChar) && !(char.IsDigit(e.KeyChar))) e.Handled = true;
                if (spin.DecimalPlaces == 0 && (e.KeyChar == '.' || e.KeyChar == ',')) e.Handled = true;
            };
            spin.TextChanged += (s, e) => { if (!Updating && decimal.TryParse(spin.Text, out var v)) { Updating = true; try { SetEditValue(v, false); } finally { Updating = false; } } };
            Inner = spin;
            base.EditValue = 0m;
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemSpinEdit();
        public new RepositoryItemSpinEdit Properties => (RepositoryItemSpinEdit)PropertiesCore;
        public decimal Value { get => Convert.ToDecimal(EditValue ?? 0m); set => EditValue = value; }
        public override object EditValue
        {
            get => base.EditValue;
            set
            {
                object v = value;
                if (v != null && !(v is DBNull) && !(v is decimal)) v = decimal.TryParse(Convert.ToString(v), out var d) ? d : 0m;
                base.EditValue = v;
            }
        }
        public override string Text { get => spin.Text; set => EditValue = value; }
        protected override void UpdateDisplay()
        {
            bool was = Updating; Updating = true;
            try
            {
                decimal v = EditValue is decimal d ? d : 0m;
                if (v < spin.Minimum) spin.Minimum = v;
                if (v > spin.Maximum) spin.Maximum = v;
                spin.Value = v;
                spin.Text = v.ToString("F" + spin.DecimalPlaces);
            }
            finally { Updating = was; }
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            bool limited = p.MinValue != 0 || p.MaxValue != 0;
            // Both limits 0 means no limits: the widest range the up-down box shows well.
            spin.Minimum = limited ? p.MinValue : int.MinValue;
            spin.Maximum = limited ? p.MaxValue : int.MaxValue;
            spin.Increment = p.Increment;
            string m = (p.Mask.EditMask ?? "").ToLowerInvariant();
            spin.DecimalPlaces = p.IsFloatValue ? (m.StartsWith("n") && m.Length > 1 && int.TryParse(m.Substring(1), out var n) ? n : 2) : 0;
            spin.ReadOnly = p.ReadOnly;
            spin.Enabled = p.Enabled && Enabled;
            spin.TextAlign = p.Appearance.TextOptions.HAlignment == HorzAlignment.Far ? HorizontalAlignment.Right : p.Appearance.TextOptions.HAlignment == HorzAlignment.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
        }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit() : base(new MemoBox { Multiline = true, AcceptsReturn = true, ScrollBars = ScrollBars.Vertical }) { Size = new Size(100, 96); }
        /// <summary>Mono sets a text box to one line's height when its handle is made; this lays it out again.</summary>
        class MemoBox : TextBox
        {
            protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); Parent?.PerformLayout(); }
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemMemoEdit();
        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)PropertiesCore;
        public string[] Lines { get => Box.Lines; set => EditValue = string.Join(Environment.NewLine, value); }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            Box.ScrollBars = Properties.ScrollBars;
            Box.WordWrap = Properties.WordWrap;
            Box.AcceptsTab = Properties.AcceptsTab;
        }
    }

    public class CheckEdit : BaseEdit
    {
        readonly CheckBox box = new CheckBox { AutoEllipsis = true };
        public CheckEdit()
        {
            // Mono's CheckBox raises only CheckedChanged when Checked is set: both lead here.
            EventHandler changed = (s, e) =>
            {
                if (Updating) return;
                Updating = true;
                try { SetEditValue(Properties.GetValueByState(box.CheckState), false); } finally { Updating = false; }
                RaiseCheckEvents();
            };
            box.CheckStateChanged += changed;
            box.CheckedChanged += changed;
            Inner = box;
            base.EditValue = false;
            Size = new Size(75, 19);
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemCheckEdit();
        public new RepositoryItemCheckEdit Properties => (RepositoryItemCheckEdit)PropertiesCore;
        public event EventHandler CheckedChanged;
        public event EventHandler CheckStateChanged;
        CheckState lastState = CheckState.Unchecked;
        void RaiseCheckEvents()
        {
            var st = box.CheckState;
            if (st == lastState) return;
            bool checkedChanged = (st == CheckState.Checked) != (lastState == CheckState.Checked);
            lastState = st;
            if (Properties.IsLockEvents) return;
            CheckStateChanged?.Invoke(this, EventArgs.Empty); Properties.RaiseCheckStateChanged(this);
            if (checkedChanged) { CheckedChanged?.Invoke(this, EventArgs.Empty); Properties.RaiseCheckedChanged(this); }
        }
        public bool Checked { get => CheckState == CheckState.Checked; set => CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        public CheckState CheckState
        {
            get => Properties.GetStateByValue(EditValue);
            set => EditValue = Properties.GetValueByState(value);
        }
        protected override void UpdateDisplay()
        {
            bool was = Updating; Updating = true;
            try { box.CheckState = Properties.GetStateByValue(EditValue); box.Image = Properties.GetStateImage(box.CheckState); } finally { Updating = was; }
            RaiseCheckEvents();
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            box.Text = p.Caption;
            box.ThreeState = p.AllowGrayed;
            box.AutoCheck = !p.ReadOnly;
            box.Appearance = System.Windows.Forms.Appearance.Normal;
            box.CheckAlign = p.GlyphAlignment == HorzAlignment.Far ? ContentAlignment.MiddleRight : p.GlyphAlignment == HorzAlignment.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft;
            box.TextAlign = p.Appearance.TextOptions.ToContentAlignment(ContentAlignment.MiddleLeft);
        }
        public override string Text { get => Properties.Caption; set => Properties.Caption = value; }
        public void Toggle() { if (!Properties.ReadOnly) Checked = !Checked; }
    }

    /// <summary>Radio buttons for Properties.Items; EditValue is the selected item's Value.</summary>
    public class RadioGroup : BaseEdit
    {
        readonly TableLayoutPanel panel = new TableLayoutPanel();
        readonly List<RadioButton> buttons = new List<RadioButton>();
        int selected = -1;
        public RadioGroup()
        {
            Inner = panel;
            Size = new Size(100, 96);
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemRadioGroup();
        public new RepositoryItemRadioGroup Properties => (RepositoryItemRadioGroup)PropertiesCore;
        public event EventHandler SelectedIndexChanged;
        public int SelectedIndex
        {
            get => selected;
            set { if (value < -1 || value >= Properties.Items.Count) value = -1; EditValue = value < 0 ? null : Properties.Items[value].Value; }
        }
        protected override void UpdateDisplay()
        {
            int idx = EditValue == null ? -1 : Properties.Items.GetItemIndexByValue(EditValue);
            bool was = Updating; Updating = true;
            try { for (int i = 0; i < buttons.Count; i++) buttons[i].Checked = i == idx; } finally { Updating = was; }
            if (idx != selected)
            {
                selected = idx;
                if (!Properties.IsLockEvents) SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            }
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            panel.SuspendLayout();
            panel.Controls.Clear(); buttons.Clear();
            panel.ColumnStyles.Clear(); panel.RowStyles.Clear();
            int n = p.Items.Count;
            int cols = p.Columns > 0 ? p.Columns : n == 0 ? 1 : (Width > Height * 2 && n <= 4 ? n : 1);
            int rows = Math.Max(1, (n + cols - 1) / cols);
            panel.ColumnCount = cols; panel.RowCount = rows;
            for (int c = 0; c < cols; c++) panel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / cols));
            for (int r = 0; r < rows; r++) panel.RowStyles.Add(new RowStyle(SizeType.Percent, 100f / rows));
            for (int i = 0; i < n; i++)
            {
                int idx = i;
                var rb = new RadioButton
                {
                    Text = p.Items[i].Description, Enabled = p.Items[i].Enabled && !p.ReadOnly, Dock = DockStyle.Fill, AutoEllipsis = true,
                    Margin = new Padding(2, 0, 2, 0), AutoCheck = false, Tag = p.Items[i].Tag
                };
                rb.Click += (s, e) => { if (!Properties.ReadOnly) SelectedIndex = idx; };
                rb.KeyDown += (s, e) => OnKeyDown(e);
                buttons.Add(rb);
                panel.Controls.Add(rb, i % cols, i / cols);
            }
            panel.ResumeLayout();
            int sel = selected; selected = -2;
            Updating = true; try { } finally { Updating = false; }
            selected = sel;
            bool was = Updating; Updating = true;
            int cur = EditValue == null ? -1 : p.Items.GetItemIndexByValue(EditValue);
            try { for (int i = 0; i < buttons.Count; i++) buttons[i].Checked = i == cur; } finally { Updating = was; }
            if (cur != selected && p.Items.Count > 0) { selected = cur; if (!p.IsLockEvents) SelectedIndexChanged?.Invoke(this, EventArgs.Empty); }
        }
        protected override void OnResize(EventArgs e) { base.OnResize(e); }
    }

    /// <summary>A link: shows its text (or Properties.Caption) and raises OpenLink when clicked.</summary>
    public class HyperLinkEdit : BaseEdit
    {
        readonly LinkLabel link = new LinkLabel { AutoEllipsis = true, TextAlign = ContentAlignment.MiddleLeft };
        public HyperLinkEdit()
        {
            link.LinkClicked += (s, e) => OpenLink_();
            link.KeyDown += (s, e) => { if (Properties.StartKey != null && e.KeyData == Properties.StartKey.Key) OpenLink_(); };
            Inner = link;
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemHyperLinkEdit();
        public new RepositoryItemHyperLinkEdit Properties => (RepositoryItemHyperLinkEdit)PropertiesCore;
        public event OpenLinkEventHandler OpenLink { add => Properties.OpenLink += value; remove => Properties.OpenLink -= value; }
        void OpenLink_()
        {
            var e = new OpenLinkEventArgs(EditValue);
            Properties.RaiseOpenLink(this, e);
            if (e.Handled || e.EditValue == null || e.EditValue.ToString() == "") return;
            try { System.Diagnostics.Process.Start(e.EditValue.ToString()); } catch (Exception) { }
        }
        public void ShowBrowser() => OpenLink_();
        protected override void UpdateDisplay() => link.Text = Properties.GetDisplayText(EditValue);
        public override string Text { get => link.Text; set => EditValue = value; }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            link.Text = Properties.GetDisplayText(EditValue);
            link.LinkColor = Properties.Appearance.ForeColor.IsEmpty ? Properties.LinkColor : Properties.Appearance.ForeColor;
            link.Image = Properties.Image;
            link.ImageAlign = ContentAlignment.MiddleLeft;
            link.Padding = Properties.Image != null ? new Padding(Properties.Image.Width + 2, 0, 0, 0) : Padding.Empty;
            link.Enabled = !Properties.ReadOnly;
            link.TextAlign = Properties.Appearance.TextOptions.ToContentAlignment(ContentAlignment.MiddleLeft);
        }
    }

    /// <summary>An image box; EditValue is an Image or its bytes.</summary>
    public class PictureEdit : BaseEdit
    {
        readonly PictureBox pic = new PictureBox();
        public PictureEdit()
        {
            Inner = pic;
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPictureEdit();
        public new RepositoryItemPictureEdit Properties => (RepositoryItemPictureEdit)PropertiesCore;
        public Image Image { get => pic.Image; set => EditValue = value; }
        public override object EditValue
        {
            get => base.EditValue;
            set => base.EditValue = value;
        }
        protected override void UpdateDisplay()
        {
            object v = EditValue;
            if (v is Image img) pic.Image = img;
            else if (v is byte[] b && b.Length > 0) { try { pic.Image = Image.FromStream(new MemoryStream(b)); } catch (ArgumentException) { pic.Image = null; } }
            else pic.Image = null;
            ApplySizeMode();
        }
        void ApplySizeMode()
        {
            switch (Properties.SizeMode)
            {
                case PictureSizeMode.Stretch: case PictureSizeMode.StretchHorizontal: case PictureSizeMode.StretchVertical: pic.SizeMode = PictureBoxSizeMode.StretchImage; break;
                case PictureSizeMode.Zoom: pic.SizeMode = PictureBoxSizeMode.Zoom; break;
                case PictureSizeMode.Squeeze:
                    pic.SizeMode = pic.Image != null && (pic.Image.Width > pic.Width || pic.Image.Height > pic.Height) ? PictureBoxSizeMode.Zoom : PictureBoxSizeMode.CenterImage; break;
                default: pic.SizeMode = Properties.PictureAlignment == ContentAlignment.TopLeft ? PictureBoxSizeMode.Normal : PictureBoxSizeMode.CenterImage; break;
            }
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            pic.BorderStyle = Properties.BorderStyle == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : Properties.BorderStyle == BorderStyles.Default ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle;
            if (!Properties.Appearance.BackColor.IsEmpty) { pic.BackColor = Properties.Appearance.BackColor; BackColor = Properties.Appearance.BackColor; }
            ApplySizeMode();
        }
        protected override void OnResize(EventArgs e) { base.OnResize(e); if (pic != null) ApplySizeMode(); }
        public void LoadImage() { using (var d = new OpenFileDialog { Filter = "Images|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.ico;*.tif;*.tiff" }) if (d.ShowDialog() == DialogResult.OK) EditValue = Image.FromFile(d.FileName); }
    }

    public class ProgressBarControl : BaseEdit
    {
        protected readonly ProgressBar Bar = new ProgressBar();
        public ProgressBarControl()
        {
            Inner = Bar;
            base.EditValue = 0;
            Size = new Size(100, 18);
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemProgressBar();
        public new RepositoryItemProgressBar Properties => (RepositoryItemProgressBar)PropertiesCore;
        public int Position { get => Bar.Value; set => EditValue = value; }
        public void PerformStep() => Position = Position + Properties.Step;
        public void Increment(int value) => Position = Position + value;
        public void Reset() => Position = Properties.Minimum;
        protected override void UpdateDisplay()
        {
            int v = 0;
            try { v = Convert.ToInt32(EditValue ?? 0); } catch (FormatException) { } catch (InvalidCastException) { }
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, v));
            if (Properties.ShowTitle) Bar.Refresh();
        }
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            Bar.Minimum = Math.Min(Properties.Minimum, Properties.Maximum);
            Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum);
            Bar.Step = Properties.Step;
            if (!Properties.StartColor.IsEmpty) Bar.ForeColor = Properties.StartColor;
        }
    }

    public class MarqueeProgressBarControl : BaseEdit
    {
        readonly ProgressBar bar = new ProgressBar { Style = ProgressBarStyle.Marquee, MarqueeAnimationSpeed = 100 };
        public MarqueeProgressBarControl() { Inner = bar; Size = new Size(100, 18); }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemMarqueeProgressBar();
        public new RepositoryItemMarqueeProgressBar Properties => (RepositoryItemMarqueeProgressBar)PropertiesCore;
        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            if (bar == null) return;
            bar.MarqueeAnimationSpeed = Properties.Stopped ? 0 : Math.Max(1, Properties.MarqueeAnimationSpeed);
        }
        public override string Text { get => Convert.ToString(EditValue); set => EditValue = value; }
    }

    /// <summary>Tokens (values with shown descriptions); EditValue is the comma-joined values.</summary>
    public class TokenEdit : TextEdit
    {
        public TokenEdit() { Box.ReadOnly = true; }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemTokenEdit();
        public new RepositoryItemTokenEdit Properties => (RepositoryItemTokenEdit)PropertiesCore;
        public event TokenEditValidateTokenEventHandler ValidateToken { add => Properties.ValidateToken += value; remove => Properties.ValidateToken -= value; }
        public bool HasTokens => EditValue != null && !(EditValue is DBNull) && EditValue.ToString() != "";
        protected override string DisplayTextFor(object value) => Properties.GetDisplayText(null, value);
        protected override object ParseText(string text) => EditValue;
        protected internal override void OnPropertiesChanged() { base.OnPropertiesChanged(); Box.ReadOnly = true; UpdateDisplay(); }
        public void ActivateTextEditor() => Box.Focus();
        public void CloseTextEditor(bool accept) { }
        public List<TokenEditToken> SelectedItems
        {
            get
            {
                var l = new List<TokenEditToken>();
                if (HasTokens) foreach (var v in EditValue.ToString().Split(',')) { var t = Properties.Tokens.Find(x => Convert.ToString(x.Value) == v.Trim()); if (t != null) l.Add(t); }
                return l;
            }
        }
    }
}
