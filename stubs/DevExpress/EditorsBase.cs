// Stand-in for the base of DevExpress.XtraEditors (BaseEdit, RepositoryItem, editor buttons and
// event args) of the DevExpress WinForms suite. An editor is a WinForms Control hosting one plain
// WinForms control (TextBox, ComboBox, CheckBox ...); its value is EditValue, its settings are in
// Properties (a RepositoryItem, which the grid also uses for in-cell editors).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Controls
{
    public enum BorderStyles { Default, NoBorder, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003 }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum ButtonPredefines { Glyph, Ellipsis, Combo, Close, SpinUp, SpinDown, SpinRight, SpinLeft, OK, Delete, Undo, Redo, Search, Clear, Plus, Minus, DropDown, Left, Right, Up, Down }
    public enum PictureSizeMode { Clip, Stretch, Zoom, Squeeze, StretchHorizontal, StretchVertical }
    public enum StyleIndeterminate { Unchecked, Grayed, Inactive }
    public enum CheckStyles { Standard, Radio, UserDefined }
    public enum ShowDropDown { SingleClick, DoubleClick, Never }
    public enum PopupBorderStyles { Default, NoBorder, Simple, Flat, Style3D }
    public enum ScrollBarVisibility { Auto, Hidden, Visible }
    public enum SearchMode { None, OnlyInPopup, AutoComplete, AutoFilter }
    public enum BestFitMode { None, BestFit, BestFitResizePopup }
    public enum HighlightStyle { Default, Standard, Skinned }
    public enum CheckedListBoxItemCheckState { }

    /// <summary>A button shown at the side of a ButtonEdit.</summary>
    public class EditorButton
    {
        public EditorButton() { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; }
        public EditorButton(ButtonPredefines kind, string caption) { Kind = kind; Caption = caption; }
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft,
            object imageLocation, Image image) { Kind = kind; Caption = caption; Width = width; Enabled = enabled; Visible = visible; IsLeft = isLeft; Image = image; }
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft,
            object imageLocation, Image image, object shortcut, object appearance, string toolTip, object tag, object superTip, bool enableImageTransparency)
            : this(kind, caption, width, enabled, visible, isLeft, imageLocation, image) { ToolTip = toolTip; Tag = tag; }
        public ButtonPredefines Kind { get; set; } = ButtonPredefines.Ellipsis;
        public string Caption { get; set; } = "";
        public Image Image { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool IsLeft { get; set; }
        public int Width { get; set; } = -1;
        public string ToolTip { get; set; }
        public object Tag { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public int Index { get; internal set; }

        /// <summary>The text drawn on the button for its kind.</summary>
        public string GetCaption()
        {
            if (!string.IsNullOrEmpty(Caption) || Kind == ButtonPredefines.Glyph) return Caption;
            switch (Kind)
            {
                case ButtonPredefines.Ellipsis: return "...";
                case ButtonPredefines.Close: case ButtonPredefines.Delete: case ButtonPredefines.Clear: return "×";
                case ButtonPredefines.Plus: return "+";
                case ButtonPredefines.Minus: return "-";
                case ButtonPredefines.OK: return "OK";
                case ButtonPredefines.SpinUp: case ButtonPredefines.Up: return "▲";
                case ButtonPredefines.Search: return "?";
                case ButtonPredefines.Left: case ButtonPredefines.SpinLeft: return "◄";
                case ButtonPredefines.Right: case ButtonPredefines.SpinRight: return "►";
                default: return "▼";
            }
        }
    }

    public class EditorButtonCollection : List<EditorButton>
    {
        internal Action Changed;
        public new void Add(EditorButton b) { b.Index = Count; base.Add(b); Changed?.Invoke(); }
        internal EditorButton Default;   // the button an editor starts with: the designer's AddRange replaces it
        public void AddRange(EditorButton[] buttons) { if (Count == 1 && this[0] == Default) base.Clear(); Default = null; foreach (var b in buttons) { b.Index = Count; base.Add(b); } Changed?.Invoke(); }
        public new void Clear() { base.Clear(); Changed?.Invoke(); }
        public new void RemoveAt(int i) { base.RemoveAt(i); Changed?.Invoke(); }
        public int VisibleCount => FindAll(b => b.Visible).Count;
    }

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; }
    }
    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);

    public class ChangingEventArgs : CancelEventArgs
    {
        public ChangingEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public ChangingEventArgs(object oldValue, object newValue, bool cancel) : base(cancel) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; }
        public object NewValue { get; set; }
    }
    public delegate void ChangingEventHandler(object sender, ChangingEventArgs e);

    public class OpenLinkEventArgs : EventArgs
    {
        public OpenLinkEventArgs(object editValue) { EditValue = editValue; }
        public object EditValue { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void OpenLinkEventHandler(object sender, OpenLinkEventArgs e);

    public class ProcessNewValueEventArgs : EventArgs
    {
        public ProcessNewValueEventArgs(object displayValue) { DisplayValue = displayValue; }
        public object DisplayValue { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void ProcessNewValueEventHandler(object sender, ProcessNewValueEventArgs e);

    public enum PopupCloseMode { Normal, Immediate, Cancel, CloseUpKey, ButtonClick }
    public class ClosedEventArgs : EventArgs
    {
        public ClosedEventArgs(PopupCloseMode mode) { CloseMode = mode; }
        public PopupCloseMode CloseMode { get; }
    }
    public delegate void ClosedEventHandler(object sender, ClosedEventArgs e);

    public class CloseUpEventArgs : EventArgs
    {
        public CloseUpEventArgs(object value, bool accept) { Value = value; AcceptValue = accept; }
        public object Value { get; set; }
        public bool AcceptValue { get; set; }
    }
    public delegate void CloseUpEventHandler(object sender, CloseUpEventArgs e);

    public class ConvertEditValueEventArgs : EventArgs
    {
        public ConvertEditValueEventArgs(object value) { Value = value; }
        public object Value { get; set; }
        public bool Handled { get; set; }
    }
    public delegate void ConvertEditValueEventHandler(object sender, ConvertEditValueEventArgs e);

    public class CustomDisplayTextEventArgs : EventArgs
    {
        public CustomDisplayTextEventArgs(object value, string text) { Value = value; DisplayText = text; }
        public object Value { get; }
        public string DisplayText { get; set; }
    }
    public delegate void CustomDisplayTextEventHandler(object sender, CustomDisplayTextEventArgs e);

    public class ItemCheckEventArgs : EventArgs
    {
        public ItemCheckEventArgs(int index, CheckState state) { Index = index; State = state; }
        public int Index { get; }
        public CheckState State { get; }
    }
    public delegate void ItemCheckEventHandler(object sender, ItemCheckEventArgs e);

    public class ItemCheckingEventArgs : CancelEventArgs
    {
        public ItemCheckingEventArgs(int index, CheckState newValue, CheckState oldValue) { Index = index; NewValue = newValue; OldValue = oldValue; }
        public int Index { get; }
        public CheckState NewValue { get; set; }
        public CheckState OldValue { get; }
    }
    public delegate void ItemCheckingEventHandler(object sender, ItemCheckingEventArgs e);

    /// <summary>One column of a LookUpEdit's drop-down list.</summary>
    public class LookUpColumnInfo
    {
        public LookUpColumnInfo() { }
        public LookUpColumnInfo(string fieldName) { FieldName = fieldName; Caption = fieldName; }
        public LookUpColumnInfo(string fieldName, string caption) { FieldName = fieldName; Caption = caption; }
        public LookUpColumnInfo(string fieldName, int width) { FieldName = fieldName; Caption = fieldName; Width = width; }
        public LookUpColumnInfo(string fieldName, string caption, int width) { FieldName = fieldName; Caption = caption; Width = width; }
        public LookUpColumnInfo(string fieldName, string caption, int width, FormatType formatType, string formatString, bool visible, HorzAlignment alignment)
        { FieldName = fieldName; Caption = caption; Width = width; FormatType = formatType; FormatString = formatString; Visible = visible; Alignment = alignment; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public int Width { get; set; } = 20;
        public bool Visible { get; set; } = true;
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; }
        public HorzAlignment Alignment { get; set; }
    }

    public class LookUpColumnInfoCollection : List<LookUpColumnInfo>
    {
        public LookUpColumnInfo this[string fieldName] => Find(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase));
        public void AddRange(LookUpColumnInfo[] columns) => base.AddRange(columns);
        public int VisibleCount => FindAll(c => c.Visible).Count;
    }

    /// <summary>An item of a combo box or list with a value and a shown text.</summary>
    public class ListBoxItem
    {
        public ListBoxItem() { }
        public ListBoxItem(object value) { Value = value; }
        public ListBoxItem(object value, string description) { Value = value; Description = description; }
        public object Value { get; set; }
        public string Description { get; set; }
        public object Tag { get; set; }
        public override string ToString() => Description ?? Convert.ToString(Value);
    }

    public class ImageComboBoxItem : ListBoxItem
    {
        public ImageComboBoxItem() { }
        public ImageComboBoxItem(object value) : base(value) { }
        public ImageComboBoxItem(object value, int imageIndex) : base(value) { ImageIndex = imageIndex; }
        public ImageComboBoxItem(string description, object value) : base(value, description) { }
        public ImageComboBoxItem(string description, int imageIndex) : base(description, description) { ImageIndex = imageIndex; }
        public ImageComboBoxItem(string description, object value, int imageIndex) : base(value, description) { ImageIndex = imageIndex; }
        public int ImageIndex { get; set; } = -1;
    }

    public class ImageListBoxItem : ListBoxItem
    {
        public ImageListBoxItem() { }
        public ImageListBoxItem(object value) : base(value) { }
        public ImageListBoxItem(object value, int imageIndex) : base(value) { ImageIndex = imageIndex; }
        public ImageListBoxItem(object value, string description, int imageIndex) : base(value, description) { ImageIndex = imageIndex; }
        public int ImageIndex { get; set; } = -1;
    }

    public class CheckedListBoxItem : ListBoxItem
    {
        public CheckedListBoxItem() { }
        public CheckedListBoxItem(object value) : base(value) { }
        public CheckedListBoxItem(object value, bool isChecked) : base(value) { CheckState = isChecked ? CheckState.Checked : CheckState.Unchecked; }
        public CheckedListBoxItem(object value, string description) : base(value, description) { }
        public CheckedListBoxItem(object value, CheckState state) : base(value) { CheckState = state; }
        public CheckedListBoxItem(object value, string description, CheckState state) : base(value, description) { CheckState = state; }
        public CheckedListBoxItem(object value, string description, CheckState state, bool enabled) : base(value, description) { CheckState = state; Enabled = enabled; }
        public CheckState CheckState { get; set; }
        public bool Enabled { get; set; } = true;
    }

    public class RadioGroupItem
    {
        public RadioGroupItem() { }
        public RadioGroupItem(object value, string description) { Value = value; Description = description; }
        public RadioGroupItem(object value, string description, bool enabled) : this(value, description) { Enabled = enabled; }
        public RadioGroupItem(object value, string description, bool enabled, object tag) : this(value, description) { Enabled = enabled; Tag = tag; }
        public object Value { get; set; }
        public string Description { get; set; }
        public bool Enabled { get; set; } = true;
        public object Tag { get; set; }
        public override string ToString() => Description;
    }

    public class RadioGroupItemCollection : List<RadioGroupItem>
    {
        internal Action Changed;
        public new void Add(RadioGroupItem i) { base.Add(i); Changed?.Invoke(); }
        public void AddRange(RadioGroupItem[] items) { base.AddRange(items); Changed?.Invoke(); }
        public new void Clear() { base.Clear(); Changed?.Invoke(); }
        public new void RemoveAt(int i) { base.RemoveAt(i); Changed?.Invoke(); }
        public int GetItemIndexByValue(object value) => FindIndex(i => Equals(i.Value, value) || (i.Value != null && value != null && i.Value.ToString() == value.ToString()));
        public void BeginUpdate() { }
        public void EndUpdate() { Changed?.Invoke(); }
    }

    /// <summary>The item list of a combo box, check list or image list control; Changed lets the
    /// owner refresh what it shows.</summary>
    public class EditorItemCollection<T> : System.Collections.ObjectModel.Collection<T>
    {
        internal Action Changed;
        int update;
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Notify(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Notify(); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); Notify(); }
        protected override void ClearItems() { base.ClearItems(); Notify(); }
        void Notify() { if (update == 0) Changed?.Invoke(); }
        public void AddRange(IEnumerable<T> items) { update++; foreach (var i in items) Add(i); update--; Notify(); }
        public void AddRange(T[] items) => AddRange((IEnumerable<T>)items);
        public void BeginUpdate() => update++;
        public void EndUpdate() { if (update > 0) update--; Notify(); }
    }

    public class ComboBoxItemCollection : EditorItemCollection<object>
    {
        public void AddRange(System.Collections.ICollection items) { var l = new List<object>(); foreach (var i in items) l.Add(i); base.AddRange(l); }
    }

    public class ImageComboBoxItemCollection : EditorItemCollection<ImageComboBoxItem>
    {
        public ImageComboBoxItem GetItem(object value) { foreach (var i in this) if (Equals(i.Value, value)) return i; return null; }
        public void Add(string description, object value, int imageIndex) => Add(new ImageComboBoxItem(description, value, imageIndex));
        public void AddRange(object[] items) { var l = new List<ImageComboBoxItem>(); foreach (var i in items) l.Add(i as ImageComboBoxItem ?? new ImageComboBoxItem(i)); AddRange(l); }
    }

    public class CheckedListBoxItemCollection : EditorItemCollection<CheckedListBoxItem>
    {
        public void Add(object value) => base.Add(value as CheckedListBoxItem ?? new CheckedListBoxItem(value));
        public void Add(object value, bool isChecked) => Add(new CheckedListBoxItem(value, isChecked));
        public void Add(object value, string description) => Add(new CheckedListBoxItem(value, description));
        public void Add(object value, string description, CheckState state, bool enabled) => Add(new CheckedListBoxItem(value, description, state, enabled));
    }

    public class ImageListBoxItemCollection : EditorItemCollection<ImageListBoxItem>
    {
        public void Add(object value) => base.Add(value as ImageListBoxItem ?? new ImageListBoxItem(value));
        public void Add(object value, int imageIndex) => Add(new ImageListBoxItem(value, imageIndex));
        public void Add(object value, string description, int imageIndex) => Add(new ImageListBoxItem(value, description, imageIndex));
    }

    public class ListBoxItemCollection : EditorItemCollection<object>
    {
        public void AddRange(System.Collections.ICollection items) { var l = new List<object>(); foreach (var i in items) l.Add(i); base.AddRange(l); }
    }
}

namespace DevExpress.XtraEditors.Mask
{
    public enum MaskType { None, DateTime, DateTimeAdvancingCaret, Numeric, RegEx, Regular, Simple, Custom, TimeSpan }
    public enum AutoCompleteType { Default, None, Strong, Optimistic }

    /// <summary>Input mask of a text editor: RegEx and Numeric masks are checked as keys are typed.</summary>
    public class MaskProperties
    {
        internal Action Changed;
        MaskType type; string mask = "";
        public MaskType MaskType { get => type; set { type = value; Changed?.Invoke(); } }
        public string EditMask { get => mask; set { mask = value ?? ""; Changed?.Invoke(); } }
        public bool UseMaskAsDisplayFormat { get; set; }
        public bool IgnoreMaskBlank { get; set; } = true;
        public bool SaveLiteral { get; set; } = true;
        public bool ShowPlaceHolders { get; set; } = true;
        public char PlaceHolder { get; set; } = '_';
        public bool BeepOnError { get; set; }
        public AutoCompleteType AutoComplete { get; set; }
        public System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>Whether a text is allowed while it is being typed: a Numeric mask takes numbers
        /// only ("d" and "n0" whole numbers), the other masks take any text.</summary>
        public bool IsAllowed(string text)
        {
            if (MaskType != MaskType.Numeric || string.IsNullOrEmpty(text) || text == "-") return true;
            string m = (EditMask ?? "").ToLowerInvariant();
            bool whole = m.StartsWith("d") || m == "n0" || m.StartsWith("#") && !m.Contains(".");
            return whole ? long.TryParse(text, out _) : decimal.TryParse(text, out _);
        }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    public enum ExportMode { Default, Value, DisplayText }

    /// <summary>The settings of an editor (and of a grid column's in-cell editor).</summary>
    public class RepositoryItem : Component, ISupportInitialize
    {
        bool readOnly, enabled = true; BorderStyles border; string nullText = ""; int locked, update;
        internal BaseEdit owner;
        public RepositoryItem()
        {
            Appearance.Changed += (s, e) => OnPropertiesChanged();
            AppearanceDisabled.Changed += (s, e) => OnPropertiesChanged();
        }
        public BaseEdit OwnerEdit => owner;
        /// <summary>The item itself (as an editor's Properties are).</summary>
        public RepositoryItem Properties => this;
        public virtual string EditorTypeName => GetType().Name.Replace("RepositoryItem", "");
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceReadOnly { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDropDown { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel(null);
        public bool ReadOnly { get => readOnly; set { readOnly = value; OnPropertiesChanged(); } }
        public bool Enabled { get => enabled; set { enabled = value; OnPropertiesChanged(); } }
        public BorderStyles BorderStyle { get => border; set { border = value; OnPropertiesChanged(); } }
        public string NullText { get => nullText; set { nullText = value ?? ""; OnPropertiesChanged(); } }
        public bool AutoHeight { get; set; } = true;
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public string Name { get; set; }
        public object Tag { get; set; }
        public AccessibleRole AccessibleRole { get; set; }
        public string AccessibleName { get; set; }
        public ExportMode ExportMode { get; set; }
        public bool AllowFocused { get; set; } = true;
        public bool AllowHtmlDraw { get; set; }
        public DefaultBoolean AllowMouseWheel { get; set; } = DefaultBoolean.Default;
        public bool IsLockEvents => locked > 0 || loading > 0;

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event EventHandler Click;
        public event EventHandler DoubleClick;
        public event KeyPressEventHandler KeyPress;
        public event KeyEventHandler KeyDown;
        public event KeyEventHandler KeyUp;
        public event EventHandler Enter;
        public event EventHandler Leave;
        public event EventHandler Validating;
        public event CustomDisplayTextEventHandler CustomDisplayText;

        /// <summary>A new editor using these settings (for a grid cell or a filter row).</summary>
        public virtual BaseEdit CreateEditor() => new TextEdit();

        /// <summary>The text shown for a value when the editor is not active.</summary>
        public virtual string GetDisplayText(object editValue) => GetDisplayText(DisplayFormat, editValue);
        public virtual string GetDisplayText(FormatInfo format, object editValue)
        {
            string s = editValue == null || editValue is DBNull ? NullText : (format ?? DisplayFormat).GetDisplayText(editValue);
            if (CustomDisplayText != null) { var e = new CustomDisplayTextEventArgs(editValue, s); CustomDisplayText(owner ?? (object)this, e); s = e.DisplayText; }
            return s;
        }

        public void LockEvents() => locked++;
        public void UnLockEvents() { if (locked > 0) locked--; }
        public virtual void BeginUpdate() => update++;
        public virtual void EndUpdate() { if (update > 0) update--; OnPropertiesChanged(); }
        int loading;
        /// <summary>Between BeginInit and EndInit (the designer's initialisation): values are taken, no events raised.</summary>
        public bool IsLoading => loading > 0;
        public void BeginInit() { update++; loading++; }
        public void EndInit() { if (update > 0) update--; if (loading > 0) loading--; OnPropertiesChanged(); }
        public virtual void Assign(RepositoryItem item)
        {
            ReadOnly = item.ReadOnly; BorderStyle = item.BorderStyle; NullText = item.NullText; AutoHeight = item.AutoHeight;
            DisplayFormat.Assign(item.DisplayFormat); EditFormat.Assign(item.EditFormat); Appearance.Assign(item.Appearance);
        }
        public virtual RepositoryItem Clone() { var r = (RepositoryItem)Activator.CreateInstance(GetType()); r.Assign(this); return r; }

        protected internal void OnPropertiesChanged() { if (update == 0) owner?.OnPropertiesChanged(); }
        protected internal virtual void RaiseEditValueChanged(object sender) { if (locked == 0) EditValueChanged?.Invoke(sender, EventArgs.Empty); }
        protected internal virtual void RaiseEditValueChanging(object sender, ChangingEventArgs e) { if (locked == 0) EditValueChanging?.Invoke(sender, e); }
        protected internal void RaiseClick(object s, EventArgs e) => Click?.Invoke(s, e);
        protected internal void RaiseDoubleClick(object s, EventArgs e) => DoubleClick?.Invoke(s, e);
        protected internal void RaiseKeyPress(object s, KeyPressEventArgs e) => KeyPress?.Invoke(s, e);
        protected internal void RaiseKeyDown(object s, KeyEventArgs e) => KeyDown?.Invoke(s, e);
        protected internal void RaiseKeyUp(object s, KeyEventArgs e) => KeyUp?.Invoke(s, e);
        protected internal void RaiseEnter(object s, EventArgs e) => Enter?.Invoke(s, e);
        protected internal void RaiseLeave(object s, EventArgs e) => Leave?.Invoke(s, e);
        protected internal void RaiseValidating(object s, EventArgs e) => Validating?.Invoke(s, e);
    }

    public class RepositoryItemCollection : List<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items) => base.AddRange(items);
        public new void Add(RepositoryItem item) { if (!Contains(item)) base.Add(item); }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        int maxLength; char passwordChar; CharacterCasing casing; bool usePwd;
        public override BaseEdit CreateEditor() => new TextEdit();
        public int MaxLength { get => maxLength; set { maxLength = value; OnPropertiesChanged(); } }
        public char PasswordChar { get => passwordChar; set { passwordChar = value; OnPropertiesChanged(); } }
        public bool UseSystemPasswordChar { get => usePwd; set { usePwd = value; OnPropertiesChanged(); } }
        public CharacterCasing CharacterCasing { get => casing; set { casing = value; OnPropertiesChanged(); } }
        public RepositoryItemTextEdit() { Mask.Changed = OnPropertiesChanged; }
        public Mask.MaskProperties Mask { get; } = new Mask.MaskProperties();
        public string EditMask { get => Mask.EditMask; set => Mask.EditMask = value; }
        public bool ValidateOnEnterKey { get; set; }
        public string NullValuePrompt { get; set; }
        public bool NullValuePromptShowForEmptyValue { get; set; }
        public bool HideSelection { get; set; } = true;
        public bool AllowNullInput { get; set; }
        public DefaultBoolean AllowNullInputDefault { get; set; } = DefaultBoolean.Default;
        public HorzAlignment TextAlignment { get; set; }
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemTextEdit t) { MaxLength = t.MaxLength; PasswordChar = t.PasswordChar; CharacterCasing = t.CharacterCasing; Mask.EditMask = t.Mask.EditMask; Mask.MaskType = t.Mask.MaskType; }
        }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        TextEditStyles style;
        public RepositoryItemButtonEdit()
        {
            Buttons.Changed = OnPropertiesChanged;
            Buttons.Add(Buttons.Default = new EditorButton());
        }
        public override BaseEdit CreateEditor() => new ButtonEdit();
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
        public TextEditStyles TextEditStyle { get => style; set { style = value; OnPropertiesChanged(); } }
        public BorderStyles ButtonsStyle { get; set; }
        public event ButtonPressedEventHandler ButtonClick;
        public event ButtonPressedEventHandler ButtonPressed;
        protected internal void RaiseButtonClick(object sender, ButtonPressedEventArgs e) { ButtonPressed?.Invoke(sender, e); ButtonClick?.Invoke(sender, e); }
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemButtonEdit b) { Buttons.Clear(); foreach (var x in b.Buttons) Buttons.Add(x); TextEditStyle = b.TextEditStyle; }
        }
    }

    /// <summary>Settings of editors with a drop-down.</summary>
    public class RepositoryItemPopupBase : RepositoryItemButtonEdit
    {
        public RepositoryItemPopupBase() { Buttons[0].Kind = ButtonPredefines.Combo; }
        public Size PopupFormSize { get; set; }
        public Size PopupFormMinSize { get; set; }
        public bool ShowPopupCloseButton { get; set; } = true;
        public bool ShowPopupShadow { get; set; }
        public bool ImmediatePopup { get; set; }
        public bool CloseOnOuterMouseClick { get; set; } = true;
        public ShowDropDown ShowDropDown { get; set; }
        public PopupBorderStyles PopupBorderStyle { get; set; }
        public DevExpress.XtraEditors.PopupSizeable PopupSizeable { get; set; }
        public event EventHandler Popup;
        public event CancelEventHandler QueryPopUp;
        public event CloseUpEventHandler CloseUp;
        public event ClosedEventHandler Closed;
        protected internal void RaisePopup(object s) => Popup?.Invoke(s, EventArgs.Empty);
        protected internal bool RaiseQueryPopUp(object s) { var e = new CancelEventArgs(); QueryPopUp?.Invoke(s, e); return !e.Cancel; }
        protected internal void RaiseCloseUp(object s, CloseUpEventArgs e) => CloseUp?.Invoke(s, e);
        protected internal void RaiseClosed(object s, ClosedEventArgs e) => Closed?.Invoke(s, e);
    }
}

namespace DevExpress.XtraEditors
{
    public enum PopupSizeable { Default, True, False }

    /// <summary>Base of all editors: hosts one WinForms control, keeps EditValue, raises the editor events.</summary>
    [ToolboxItem(false)]
    public abstract class BaseEdit : Control, ISupportInitialize
    {
        RepositoryItem props;
        object editValue;
        protected internal bool Updating;
        Control inner;
        ToolTipController toolTipController;
        readonly ErrorProvider errorIcon = new ErrorProvider { BlinkStyle = ErrorBlinkStyle.NeverBlink };
        string errorText;

        protected BaseEdit()
        {
            SetStyle(ControlStyles.Selectable, false);
            Size = new Size(100, 20);
        }

        protected abstract RepositoryItem CreateRepositoryItem();

        protected RepositoryItem PropertiesCore
        {
            get
            {
                if (props == null) { props = CreateRepositoryItem(); props.owner = this; }
                return props;
            }
        }
        public RepositoryItem Properties => PropertiesCore;
        public virtual string EditorTypeName => PropertiesCore.EditorTypeName;

        /// <summary>The WinForms control that shows and edits the value.</summary>
        protected Control Inner
        {
            get => inner;
            set
            {
                inner = value;
                value.Dock = DockStyle.Fill;
                value.KeyDown += (s, e) => { OnKeyDown(e); };
                value.KeyUp += (s, e) => { OnKeyUp(e); };
                value.KeyPress += (s, e) => { OnKeyPress(e); };
                value.Click += (s, e) => OnClick(e);
                value.DoubleClick += (s, e) => OnDoubleClick(e);
                value.MouseDown += (s, e) => OnMouseDown(Translate(e));
                value.MouseUp += (s, e) => OnMouseUp(Translate(e));
                value.MouseMove += (s, e) => OnMouseMove(Translate(e));
                value.MouseEnter += (s, e) => OnMouseEnter(e);
                value.MouseLeave += (s, e) => OnMouseLeave(e);
                value.MouseHover += (s, e) => OnMouseHover(e);
                value.GotFocus += (s, e) => OnGotFocus(e);
                value.LostFocus += (s, e) => OnLostFocus(e);
                Controls.Add(value);
                ApplyAppearance();
            }
        }
        MouseEventArgs Translate(MouseEventArgs e)
        {
            if (inner == null || inner.Parent != this) return e;
            return new MouseEventArgs(e.Button, e.Clicks, e.X + inner.Left, e.Y + inner.Top, e.Delta);
        }

        public virtual object EditValue
        {
            get => editValue;
            set => SetEditValue(value, true);
        }

        /// <summary>Sets the value: EditValueChanging (may cancel), then the display, then EditValueChanged.</summary>
        protected internal void SetEditValue(object value, bool updateDisplay)
        {
            if (ValuesEqual(editValue, value)) { if (updateDisplay) UpdateDisplay(); return; }
            var ch = new ChangingEventArgs(editValue, value);
            bool quiet = PropertiesCore.IsLockEvents;
            if (!quiet) { OnEditValueChanging(ch); PropertiesCore.RaiseEditValueChanging(this, ch); }
            if (ch.Cancel) { UpdateDisplay(); return; }
            editValue = ch.NewValue;
            IsModified = true;
            if (updateDisplay) UpdateDisplay();
            if (!quiet) { OnEditValueChanged(); PropertiesCore.RaiseEditValueChanged(this); }
            base.OnTextChanged(EventArgs.Empty);
        }
        static bool ValuesEqual(object a, object b)
        {
            if (a is DBNull) a = null;
            if (b is DBNull) b = null;
            if (a == null || b == null) return a == null && b == null;
            return a.GetType() == b.GetType() && Equals(a, b);
        }

        /// <summary>Shows the current EditValue in the hosted control.</summary>
        protected virtual void UpdateDisplay() { }
        /// <summary>Applies the Properties to the hosted control.</summary>
        protected internal virtual void OnPropertiesChanged()
        {
            ApplyAppearance();
            if (inner != null) inner.Enabled = PropertiesCore.Enabled;
        }
        protected void ApplyAppearance()
        {
            var a = PropertiesCore.Appearance;
            Control c = inner ?? this;
            if (a.BackColor.A < 255 && !a.BackColor.IsEmpty)
            {
                // WinForms controls here refuse a transparent back colour: show the parent's colour instead.
                BackColor = Color.Empty;
                if (inner != null) inner.BackColor = Parent != null ? Parent.BackColor : Color.Empty;
            }
            else if (!a.BackColor.IsEmpty) { c.BackColor = a.BackColor; if (inner != null) BackColor = a.BackColor; }
            if (!a.ForeColor.IsEmpty) c.ForeColor = a.ForeColor;
            if (a.Font != null) { c.Font = a.Font; Font = a.Font; }
        }

        protected override void OnParentBackColorChanged(EventArgs e)
        {
            base.OnParentBackColorChanged(e);
            if (PropertiesCore.Appearance.BackColor.A < 255 && !PropertiesCore.Appearance.BackColor.IsEmpty) ApplyAppearance();
        }
        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (PropertiesCore.Appearance.BackColor.A < 255 && !PropertiesCore.Appearance.BackColor.IsEmpty) ApplyAppearance();
        }

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        protected virtual void OnEditValueChanged() => EditValueChanged?.Invoke(this, EventArgs.Empty);
        protected virtual void OnEditValueChanging(ChangingEventArgs e) => EditValueChanging?.Invoke(this, e);

        public override string Text
        {
            get => PropertiesCore.GetDisplayText(editValue);
            set => EditValue = value;
        }
        public bool IsModified { get; set; }
        public bool ReadOnly { get => PropertiesCore.ReadOnly; set => PropertiesCore.ReadOnly = value; }
        public BorderStyles BorderStyle { get => PropertiesCore.BorderStyle; set => PropertiesCore.BorderStyle = value; }
        public UserLookAndFeel LookAndFeel => PropertiesCore.LookAndFeel;
        public bool EnterMoveNextControl { get; set; }
        public bool InplaceType { get; set; }
        public object OldEditValue { get; protected set; }
        public bool IsEditorActive => ContainsFocus;
        public bool IsNullValue => editValue == null || editValue is DBNull;
        public ToolTipController ToolTipController
        {
            get => toolTipController;
            set { toolTipController = value; if (!string.IsNullOrEmpty(ToolTip)) value?.SetToolTip(inner ?? this, ToolTip); }
        }
        string toolTip;
        public string ToolTip
        {
            get => toolTip;
            set { toolTip = value; (toolTipController ?? ToolTipController.DefaultController).SetToolTip(inner ?? this, value); }
        }
        public string ToolTipTitle { get; set; }
        public ToolTipIconType ToolTipIconType { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public Utils.Menu.IDXMenuManager MenuManager { get; set; }

        /// <summary>An error text shows an error icon beside the editor.</summary>
        public string ErrorText
        {
            get => errorText;
            set { errorText = value; errorIcon.SetError(this, value ?? ""); }
        }
        public DXErrorProvider.ErrorType ErrorIconType { get; set; }
        public Image ErrorIcon { get; set; }

        public new void Select() { if (inner != null) inner.Select(); else base.Select(); }
        public new bool Focus() => inner != null ? inner.Focus() : base.Focus();
        public override bool Focused => inner != null ? inner.Focused : base.Focused;
        public virtual void SelectAll() { if (inner is TextBoxBase t) t.SelectAll(); }
        public virtual void Reset() => EditValue = null;
        public bool DoValidate() { var e = new CancelEventArgs(); OnValidating(e); if (!e.Cancel) OnValidated(EventArgs.Empty); return !e.Cancel; }
        public void SendKey(object message, KeyPressEventArgs e) => OnKeyPress(e);
        public void BeginInit() { }
        public void EndInit() => OnPropertiesChanged();
        public void CancelUpdate() { }
        public void Refresh(bool force) => Refresh();

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (inner != null && !inner.Focused && inner.CanFocus) inner.Focus();
        }
        protected override void OnEnter(EventArgs e) { OldEditValue = editValue; base.OnEnter(e); PropertiesCore.RaiseEnter(this, e); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); PropertiesCore.RaiseLeave(this, e); }
        protected override void OnValidating(CancelEventArgs e) { base.OnValidating(e); PropertiesCore.RaiseValidating(this, e); }
        protected override void OnKeyPress(KeyPressEventArgs e) { base.OnKeyPress(e); if (!e.Handled) PropertiesCore.RaiseKeyPress(this, e); }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (!e.Handled) PropertiesCore.RaiseKeyDown(this, e);
            if (!e.Handled && EnterMoveNextControl && e.KeyCode == Keys.Enter) { Parent?.SelectNextControl(this, true, true, true, true); e.Handled = true; }
        }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); PropertiesCore.RaiseKeyUp(this, e); }
        protected override void OnClick(EventArgs e) { base.OnClick(e); PropertiesCore.RaiseClick(this, e); }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); PropertiesCore.RaiseDoubleClick(this, e); }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); if (inner != null) inner.Enabled = Enabled && PropertiesCore.Enabled; }
        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); if (inner != null && PropertiesCore.Appearance.Font == null) inner.Font = Font; }
        protected override void Dispose(bool disposing) { if (disposing) errorIcon.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>A text editor on a WinForms TextBox.</summary>
    public class TextEdit : BaseEdit
    {
        protected readonly TextBox Box;
        public TextEdit() : this(new TextBox()) { }
        protected TextEdit(TextBox box)
        {
            Box = box;
            box.TextChanged += (s, e) => { if (!Updating && ValueFollowsTyping) { Updating = true; try { SetEditValue(ParseText(box.Text), false); } finally { Updating = false; } } };
            box.KeyPress += (s, e) => CheckMask(e);
            Inner = box;
            OnPropertiesChanged();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemTextEdit();
        public new RepositoryItemTextEdit Properties => (RepositoryItemTextEdit)PropertiesCore;

        /// <summary>Whether the value follows each typed key (a date editor takes its text when left).</summary>
        protected virtual bool ValueFollowsTyping => true;
        /// <summary>The value for a typed text (a text editor's value is its text).</summary>
        protected virtual object ParseText(string text) => text;

        protected override void UpdateDisplay()
        {
            if (Updating) return;
            Updating = true;
            try { Box.Text = DisplayTextFor(EditValue); } finally { Updating = false; }
        }
        protected virtual string DisplayTextFor(object value)
        {
            if (value == null || value is DBNull) return "";
            var f = Properties.EditFormat;
            return f.IsEmpty ? Convert.ToString(value) : f.GetDisplayText(value);
        }

        void CheckMask(KeyPressEventArgs e)
        {
            if (e.Handled || char.IsControl(e.KeyChar) || Properties.ReadOnly) return;
            string text = Box.Text.Remove(Box.SelectionStart, Box.SelectionLength).Insert(Box.SelectionStart, e.KeyChar.ToString());
            if (!Properties.Mask.IsAllowed(text)) e.Handled = true;
        }

        protected internal override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            var p = Properties;
            Box.ReadOnly = p.ReadOnly;
            Box.MaxLength = p.MaxLength > 0 ? p.MaxLength : 32767;
            Box.UseSystemPasswordChar = p.UseSystemPasswordChar;
            if (!p.UseSystemPasswordChar) Box.PasswordChar = p.PasswordChar;
            Box.CharacterCasing = p.CharacterCasing;
            Box.BorderStyle = p.BorderStyle == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None :
                p.BorderStyle == BorderStyles.Default || p.BorderStyle == BorderStyles.Style3D ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle;
            Box.TextAlign = p.Appearance.TextOptions.HAlignment == HorzAlignment.Center ? HorizontalAlignment.Center :
                p.Appearance.TextOptions.HAlignment == HorzAlignment.Far ? HorizontalAlignment.Right : HorizontalAlignment.Left;
            if (p.ReadOnly && p.Appearance.BackColor.IsEmpty) Box.BackColor = SystemColors.Window;
        }

        public int SelectionStart { get => Box.SelectionStart; set => Box.SelectionStart = value; }
        public int SelectionLength { get => Box.SelectionLength; set => Box.SelectionLength = value; }
        public string SelectedText { get => Box.SelectedText; set => Box.SelectedText = value; }
        public override string Text { get => Box.Text; set => EditValue = value; }
        public void Select(int start, int length) => Box.Select(start, length);
        public void DeselectAll() => Box.DeselectAll();
        public void Copy() => Box.Copy();
        public void Paste() => Box.Paste();
        public void Cut() => Box.Cut();
        public void Undo() => Box.Undo();
        public void ScrollToCaret() => Box.ScrollToCaret();
        public bool CanUndo => Box.CanUndo;
        public int MaskBoxSelectionStart => Box.SelectionStart;
        public TextBox MaskBox => Box;
    }
}
