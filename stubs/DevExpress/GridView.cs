// Stand-in for DevExpress.XtraGrid.Views (BaseView, ColumnView, GridView, BandedGridView, CardView,
// hit info, event args) of the DevExpress WinForms suite. A view answers from the list bound to its
// GridControl (row handle = position in that list, in its sort order) and lays its columns into
// the GridControl's DataGridView, raising its events from the DataGridView's.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid.Views.Base
{
    public enum ShowFilterPanelMode { Default, ShowAlways, Never }

    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
    public delegate void CustomColumnDisplayTextEventHandler(object sender, CustomColumnDisplayTextEventArgs e);
    public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);

    public class FocusedRowChangedEventArgs : EventArgs
    {
        public FocusedRowChangedEventArgs(int prev, int focused) { PrevFocusedRowHandle = prev; FocusedRowHandle = focused; }
        public int PrevFocusedRowHandle { get; }
        public int FocusedRowHandle { get; }
    }
    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(int rowHandle, GridColumn column, object value) { RowHandle = rowHandle; Column = column; Value = value; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public object Value { get; }
    }
    public class CustomColumnDisplayTextEventArgs : EventArgs
    {
        public GridColumn Column { get; internal set; }
        public object Value { get; internal set; }
        public string DisplayText { get; set; }
        public int ListSourceRowIndex { get; internal set; }
        public int RowHandle { get; internal set; }
        public bool IsForGroupRow => false;
    }
    public class RowCellCustomDrawEventArgs : EventArgs
    {
        public GraphicsCache Cache { get; internal set; }
        public Graphics Graphics => Cache.Graphics;
        public Rectangle Bounds { get; internal set; }
        public AppearanceObject Appearance { get; internal set; }
        public int RowHandle { get; internal set; }
        public GridColumn Column { get; internal set; }
        public object CellValue { get; internal set; }
        public string DisplayText { get; set; }
        public bool Handled { get; set; }
    }

    public class ViewAppearances
    {
        internal Action Changed;
        // Set on a view's PaintAppearance: each item is a copy of the view's own with the font resolved.
        internal ViewAppearances Source; internal Func<Font> DefaultFont;
        readonly Dictionary<string, AppearanceObject> items = new Dictionary<string, AppearanceObject>();
        protected AppearanceObject Item(string name)
        {
            if (!items.TryGetValue(name, out var a))
            {
                items[name] = a = new AppearanceObject();
                if (Source == null) a.Changed += (s, e) => Changed?.Invoke();
                else { var own = Source.Item(name); a.BackColor = own.BackColor; a.ForeColor = own.ForeColor; a.Font = own.Font ?? DefaultFont(); }
            }
            return a;
        }
        public AppearanceObject HeaderPanel => Item("HeaderPanel");
        public AppearanceObject FooterPanel => Item("FooterPanel");
        public AppearanceObject Row => Item("Row");
        public AppearanceObject EvenRow => Item("EvenRow");
        public AppearanceObject OddRow => Item("OddRow");
        public AppearanceObject GroupRow => Item("GroupRow");
        public AppearanceObject GroupFooter => Item("GroupFooter");
        public AppearanceObject GroupPanel => Item("GroupPanel");
        public AppearanceObject FocusedRow => Item("FocusedRow");
        public AppearanceObject FocusedCell => Item("FocusedCell");
        public AppearanceObject SelectedRow => Item("SelectedRow");
        public AppearanceObject HideSelectionRow => Item("HideSelectionRow");
        public AppearanceObject Empty => Item("Empty");
        public AppearanceObject Preview => Item("Preview");
        public AppearanceObject ViewCaption => Item("ViewCaption");
        public AppearanceObject Lines => Item("Lines");
        public AppearanceObject HorzLine => Item("HorzLine");
        public AppearanceObject VertLine => Item("VertLine");
        public AppearanceObject Card => Item("Card");
        public AppearanceObject FieldCaption => Item("FieldCaption");
        public AppearanceObject FieldValue => Item("FieldValue");
        public AppearanceObject CardCaption => Item("CardCaption");
        public AppearanceObject BandPanel => Item("BandPanel");
    }

    public class ColumnViewOptionsBehavior
    {
        internal Action Changed;
        bool editable = true, readOnly;
        public bool Editable { get => editable; set { if (editable == value) return; editable = value; Changed?.Invoke(); } }
        public bool ReadOnly { get => readOnly; set { if (readOnly == value) return; readOnly = value; Changed?.Invoke(); } }
        public bool AllowIncrementalSearch { get; set; }
        public bool AutoPopulateColumns { get; set; } = true;
        public bool AutoSelectAllInEditor { get; set; } = true;
        public bool FocusLeaveOnTab { get; set; }
        public bool AllowAddRows { get; set; }
        public bool AllowDeleteRows { get; set; }
        public bool AutoExpandAllGroups { get; set; }
        public bool ImmediateUpdateRowPosition { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean AllowFixedGroups { get; set; }
        public EditorShowMode EditorShowMode { get; set; }
    }
    public enum EditorShowMode { Default, MouseDown, MouseUp, Click, MouseDownFocused }

    public class ColumnViewOptionsSelection
    {
        internal Action Changed;
        bool multi;
        public bool MultiSelect { get => multi; set { if (multi == value) return; multi = value; Changed?.Invoke(); } }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool EnableAppearanceHideSelection { get; set; } = true;
        public bool InvertSelection { get; set; }
        public bool UseIndicatorForSelection { get; set; } = true;
        public GridMultiSelectMode MultiSelectMode { get; set; }
    }
    public enum GridMultiSelectMode { RowSelect, CellSelect, CheckBoxRowSelect }

    public class ColumnViewOptionsFilter
    {
        public bool AllowFilterEditor { get; set; } = true;
        public bool AllowMRUFilterList { get; set; } = true;
        public bool AllowColumnMRUFilterList { get; set; } = true;
        public bool AllowFilterIncrementalSearch { get; set; } = true;
        public bool ShowAllTableValuesInFilterPopup { get; set; }
    }

    public abstract class BaseView : Component, ISupportInitialize
    {
        GridControl grid;
        public GridControl GridControl
        {
            get => grid;
            set { if (grid == value) return; grid = value; if (value != null && value.MainView == null) value.MainView = this; }
        }
        public string Name { get; set; } = "";
        public string ViewCaption { get; set; }
        public object Tag { get; set; }
        public DevExpress.XtraEditors.Controls.BorderStyles BorderStyle { get; set; }
        public bool IsFocusedView => grid != null && grid.ContainsFocus;
        public BaseView ParentView => null;

        public event EventHandler Click, DoubleClick, GotFocus, LostFocus, DataSourceChanged, Layout;
        public event MouseEventHandler MouseDown, MouseUp, MouseMove, MouseWheel;
        public event EventHandler MouseEnter, MouseLeave;
        public event KeyEventHandler KeyDown, KeyUp;
        public event KeyPressEventHandler KeyPress;

        protected internal void RaiseClick(EventArgs e) => Click?.Invoke(this, e);
        protected internal void RaiseDoubleClick(EventArgs e) => DoubleClick?.Invoke(this, e);
        protected internal void RaiseMouse(string kind, MouseEventArgs e)
        {
            switch (kind)
            {
                case "Down": MouseDown?.Invoke(this, e); break;
                case "Up": MouseUp?.Invoke(this, e); break;
                case "Move": MouseMove?.Invoke(this, e); break;
                case "Wheel": MouseWheel?.Invoke(this, e); break;
            }
        }
        protected internal void RaiseEnterLeave(bool enter) { if (enter) MouseEnter?.Invoke(this, EventArgs.Empty); else MouseLeave?.Invoke(this, EventArgs.Empty); }
        protected internal void RaiseKey(bool down, KeyEventArgs e) { if (down) KeyDown?.Invoke(this, e); else KeyUp?.Invoke(this, e); }
        protected internal void RaiseKeyPress(KeyPressEventArgs e) => KeyPress?.Invoke(this, e);
        protected internal void RaiseFocus(bool got) { if (got) GotFocus?.Invoke(this, EventArgs.Empty); else LostFocus?.Invoke(this, EventArgs.Empty); }
        protected void RaiseDataSourceChanged() { DataSourceChanged?.Invoke(this, EventArgs.Empty); Layout?.Invoke(this, EventArgs.Empty); }

        public virtual void BeginInit() { }
        public virtual void EndInit() => LayoutChanged();
        public void BeginUpdate() => updating++;
        public void EndUpdate() { if (--updating <= 0) { updating = 0; LayoutChanged(); } }
        public void BeginDataUpdate() => BeginUpdate();
        public void EndDataUpdate() { EndUpdate(); RefreshData(); }
        protected int updating;
        public void Focus() => grid?.Grid.Focus();
        public void Invalidate() => grid?.Grid.Invalidate();
        public virtual void RefreshData() { }
        public virtual void LayoutChanged() { }
        internal virtual void DataChanged() { }
        internal virtual void Attach() { }
        internal virtual void Detach() { }
        public virtual void SaveLayoutToStream(Stream s) { }
        public virtual void RestoreLayoutFromStream(Stream s) { }
        public void SaveLayoutToXml(string path) { using (var f = File.Create(path)) SaveLayoutToStream(f); }
        public void RestoreLayoutFromXml(string path) { if (File.Exists(path)) using (var f = File.OpenRead(path)) RestoreLayoutFromStream(f); }
    }

    public class ColumnView : BaseView
    {
        IList list;
        PropertyDescriptorCollection props;
        int focused = GridControl.InvalidRowHandle;
        readonly HashSet<int> selected = new HashSet<int>();
        bool layoutPending, syncing, settingValue;
        readonly Dictionary<DataGridViewColumn, GridColumn> byGridCol = new Dictionary<DataGridViewColumn, GridColumn>();

        public ColumnView()
        {
            Columns = new GridColumnCollection(this);
            OptionsBehavior.Changed = OptionsChanged;
            OptionsSelection.Changed = OptionsChanged;
        }

        public GridColumnCollection Columns { get; }
        public ColumnViewOptionsBehavior OptionsBehavior { get; } = new ColumnViewOptionsBehavior();
        public ColumnViewOptionsSelection OptionsSelection { get; } = new ColumnViewOptionsSelection();
        public ColumnViewOptionsFilter OptionsFilter { get; } = new ColumnViewOptionsFilter();
        public GridColumnCollection VisibleColumns
        {
            get { var c = new GridColumnCollection(new ColumnView()); foreach (var x in Ordered()) c.Add(x); return c; }
        }
        internal IEnumerable<GridColumn> Ordered() => Columns.Where(c => c.Visible && c.VisibleIndex >= 0 && (ShowGrouped || c.GroupIndex < 0)).OrderBy(c => c.VisibleIndex);
        internal virtual bool ShowGrouped => true;
        internal IEnumerable<GridColumn> GroupColumns => Columns.Where(c => c.GroupIndex >= 0).OrderBy(c => c.GroupIndex);
        /// <summary>The grid's columns on screen: grouped columns first (the group's value and summaries
        /// on its first row, as there are no group rows here), then the visible ones.</summary>
        internal IEnumerable<GridColumn> ShownColumns() => (ShowGrouped ? Enumerable.Empty<GridColumn>() : GroupColumns).Concat(Ordered());
        string GroupKey(int h, GridColumn upTo) => string.Join("\u0002", GroupColumns.TakeWhile(g => g.GroupIndex <= upTo.GroupIndex).Select(g => Convert.ToString(GetRowCellValue(h, g))));
        /// <summary>The text of grouped column <paramref name="c"/> in row <paramref name="h"/>: on a group's first row its value and the group summaries, else nothing.</summary>
        internal string GroupCellText(int h, GridColumn c)
        {
            var key = GroupKey(h, c);
            if (h > 0 && GroupKey(h - 1, c) == key) return "";
            var members = Enumerable.Range(h, RowCount - h).TakeWhile(x => GroupKey(x, c) == key).ToList();
            var sums = (this as GridView)?.GroupSummary ?? new GridGroupSummaryItemCollection();
            return GetRowCellDisplayText(h, c) + string.Concat(sums.Select(si => si.Compute(members.Select(x => GetRowCellValue(x, si.FieldName)))));
        }

        /// <summary>The footer summary text of a column over the given rows (null when it has none).</summary>
        internal string FooterText(GridColumn c, IEnumerable<int> handles) =>
            c.SummaryItem.SummaryType == DevExpress.Data.SummaryItemType.None ? null
            : c.SummaryItem.Compute(handles.Select(h => GetRowCellValue(h, string.IsNullOrEmpty(c.SummaryItem.FieldName) ? c.FieldName : c.SummaryItem.FieldName)));

        /// <summary>Makes VisibleIndex 0..n-1 among visible columns, keeping their order.</summary>
        internal void Renumber() { int i = 0; foreach (var c in Ordered().ToList()) c.SetVisibleIndexQuiet(i++); }

        // ---- data ----
        internal IList DataList => list;
        public object DataSource => GridControl?.DataSource;
        public int RowCount => list?.Count ?? 0;
        public int DataRowCount => RowCount;
        public bool IsValidRowHandle(int h) => h >= 0 && h < RowCount;
        public bool IsDataRow(int h) => IsValidRowHandle(h);
        public bool IsNewItemRow(int h) => h == GridControl.NewItemRowHandle;
        public bool IsGroupRow(int h) => false;
        public bool IsFirstRow => focused == 0;
        public bool IsLastRow => focused == RowCount - 1;
        public int GetVisibleIndex(int h) => h;
        public int GetVisibleRowHandle(int i) => IsValidRowHandle(i) ? i : GridControl.InvalidRowHandle;
        public int GetDataSourceRowIndex(int h) => h;
        public int GetRowHandle(int listIndex) => listIndex;
        internal Type FieldType(string f) => props?.Find(f, true)?.PropertyType;

        internal override void DataChanged()
        {
            PostRowEdit();
            if (list is IBindingList old) old.ListChanged -= OnListChanged;
            var ds = GridControl?.DataSource;
            var old0 = list;
            list = ds == null ? null : ListBindingHelper.GetList(ds, GridControl.DataMember) as IList;
            if (!ReferenceEquals(list, old0)) sourceSort = (list as DataView)?.Sort ?? "";
            if (list == null && ds is IEnumerable en && !(ds is string)) list = en.Cast<object>().ToList();
            props = list == null ? null : ListBindingHelper.GetListItemProperties(list);
            if (list is IBindingList bl) bl.ListChanged += OnListChanged;
            if (Columns.Count == 0 && props != null && OptionsBehavior.AutoPopulateColumns) PopulateColumns();
            selected.Clear();
            ApplySort();
            int prev = focused;
            focused = RowCount > 0 ? 0 : GridControl.InvalidRowHandle;
            LayoutChanged();
            RaiseDataSourceChanged();
            if (prev != focused) OnFocusedRowChanged(prev, focused);
        }

        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.PropertyDescriptorChanged || e.ListChangedType == ListChangedType.PropertyDescriptorAdded)
                props = ListBindingHelper.GetListItemProperties(list);
            UpdateFooter();
            // The focus stays on its data row when rows move (a sort key changed), come or go before it.
            int f0 = focused;
            if (focused >= 0)
                switch (e.ListChangedType)
                {
                    case ListChangedType.ItemMoved:
                        if (e.OldIndex == focused) focused = e.NewIndex;
                        else if (e.OldIndex < focused && e.NewIndex >= focused) focused--;
                        else if (e.OldIndex > focused && e.NewIndex <= focused) focused++;
                        break;
                    case ListChangedType.ItemAdded: if (e.NewIndex <= focused && RowCount > 1) focused++; break;
                    case ListChangedType.ItemDeleted: if (e.NewIndex < focused) focused--; break;
                }
            // The inner grid moves its own current row on these changes: until the queued sync, the view's focus leads.
            // Not when the inner grid posted the held edit itself, leaving the row for another (a click): the focus follows it.
            bool posted = editRow != null && !editRow.HasVersion(DataRowVersion.Proposed);
            if (posted) { editRow = null; listChanging = false; }
            else if (!listChanging && GridControl != null && GridControl.Grid.IsHandleCreated)
            {
                listChanging = true;
                GridControl.Grid.BeginInvoke((Action)(() => { listChanging = false; SyncGridFocus(); }));
            }
            int prev = focused;   // a shifted handle of the same row is no focus change
            if (RowCount == 0) focused = GridControl.InvalidRowHandle;
            else if (focused >= RowCount) focused = RowCount - 1;
            else if (focused < 0) focused = 0;
            if (prev != focused) OnFocusedRowChanged(prev, focused);
        }

        public void PopulateColumns()
        {
            Columns.Clear();
            if (props == null) return;
            int i = 0;
            foreach (PropertyDescriptor p in props)
            {
                if (typeof(IList).IsAssignableFrom(p.PropertyType) && p.PropertyType != typeof(byte[])) continue;
                var c = new GridColumn { FieldName = p.Name, Name = "col" + p.Name, Caption = p.DisplayName };
                Columns.Add(c);
                c.VisibleIndex = i++;
            }
        }
        public void PopulateColumns(object dataSource) { GridControl.DataSource = dataSource; PopulateColumns(); }

        public object GetRow(int h) => IsValidRowHandle(h) ? list[h] : null;
        public object GetFocusedRow() => GetRow(focused);
        public DataRow GetDataRow(int h) => (GetRow(h) as DataRowView)?.Row;
        public DataRow GetFocusedDataRow() => GetDataRow(focused);

        public object GetRowCellValue(int h, string field)
        {
            var item = GetRow(h);
            if (item == null || string.IsNullOrEmpty(field)) return null;
            if (item is DataRowView drv) return drv.Row.Table.Columns.Contains(field) ? drv.Row[field, drv.RowVersion == DataRowVersion.Original && drv.Row.RowState == DataRowState.Deleted ? DataRowVersion.Original : DataRowVersion.Default] : null;
            var p = props?.Find(field, true) ?? TypeDescriptor.GetProperties(item).Find(field, true);
            return p?.GetValue(item);
        }
        public object GetRowCellValue(int h, GridColumn column) => column == null ? null : GetRowCellValue(h, column.FieldName);
        public object GetListSourceRowCellValue(int listIndex, string field) => GetRowCellValue(listIndex, field);
        public object GetListSourceRowCellValue(int listIndex, GridColumn column) => GetRowCellValue(listIndex, column);
        public object GetFocusedRowCellValue(string field) => GetRowCellValue(focused, field);
        public object GetFocusedRowCellValue(GridColumn column) => GetRowCellValue(focused, column);
        public object GetFocusedValue() => GetRowCellValue(focused, FocusedColumn);

        public void SetRowCellValue(int h, string field, object value) => SetRowCellValue(h, Columns.ColumnByFieldName(field), field, value);
        public void SetRowCellValue(int h, GridColumn column, object value) { if (column != null) SetRowCellValue(h, column, column.FieldName, value); }
        void SetRowCellValue(int h, GridColumn column, string field, object value)
        {
            var item = GetRow(h);
            if (item == null) return;
            settingValue = true;
            try
            {
                if (item is DataRowView drv)
                {
                    if (!drv.Row.Table.Columns.Contains(field)) return;
                    if (h == focused && editRow != drv.Row) { PostRowEdit(); drv.Row.BeginEdit(); editRow = drv.Row; }
                    var dc = drv.Row.Table.Columns[field];
                    drv.Row[field] = value == null || (value is string s && s.Length == 0 && dc.DataType != typeof(string)) ? DBNull.Value : value;
                }
                else
                {
                    var p = props?.Find(field, true);
                    if (p == null || p.IsReadOnly) return;
                    p.SetValue(item, value == null || value is DBNull ? null : value);
                }
            }
            finally { settingValue = false; }
            if (GridControl != null && h < GridControl.Grid.RowCount) GridControl.Grid.InvalidateRow(h);
            if (column != null) OnCellValueChanged(h, column, GetRowCellValue(h, field));
        }
        public void SetFocusedRowCellValue(string field, object value) => SetRowCellValue(focused, field, value);
        public void SetFocusedRowCellValue(GridColumn column, object value) => SetRowCellValue(focused, column, value);
        public void SetFocusedValue(object value) => SetRowCellValue(focused, FocusedColumn, value);

        public string GetRowCellDisplayText(int h, string field) => GetRowCellDisplayText(h, Columns.ColumnByFieldName(field));
        public string GetRowCellDisplayText(int h, GridColumn column)
        {
            if (column == null) return "";
            var v = GetRowCellValue(h, column);
            var item = column.ColumnEdit;
            bool text = item != null && column.DisplayFormat.IsEmpty && !Late.Is(item, "RepositoryItemCheckEdit") && !Late.Is(item, "RepositoryItemPictureEdit");
            return DisplayText(h, column, v, text ? ItemText(item, v) : DefaultText(column, v));
        }
        internal static string DefaultText(GridColumn c, object v)
        {
            if (v == null || v is DBNull) return "";
            if (!c.DisplayFormat.IsEmpty) return c.DisplayFormat.GetDisplayText(v);
            return Convert.ToString(v);
        }
        internal string DisplayText(int h, GridColumn c, object v, string text)
        {
            if (CustomColumnDisplayText == null) return text;
            var e = new CustomColumnDisplayTextEventArgs { Column = c, Value = v, DisplayText = text, ListSourceRowIndex = h, RowHandle = h };
            CustomColumnDisplayText(this, e);
            return e.DisplayText;
        }

        public int LocateByValue(string field, object value, params object[] completed) => LocateByValue(0, Columns.ColumnByFieldName(field), value, field);
        public int LocateByValue(int start, GridColumn column, object value) => LocateByValue(start, column, value, column?.FieldName);
        int LocateByValue(int start, GridColumn column, object value, string field)
        {
            for (int h = Math.Max(0, start); h < RowCount; h++)
            {
                var v = GetRowCellValue(h, field);
                if (Equals(v, value) || (v != null && value != null && Convert.ToString(v) == Convert.ToString(value))) return h;
            }
            return GridControl.InvalidRowHandle;
        }
        public int LocateByDisplayText(int start, GridColumn column, string text)
        {
            for (int h = Math.Max(0, start); h < RowCount; h++) if (GetRowCellDisplayText(h, column) == text) return h;
            return GridControl.InvalidRowHandle;
        }

        // ---- focus and selection ----
        public int FocusedRowHandle
        {
            get => focused;
            set
            {
                int v = value;
                if (v != GridControl.InvalidRowHandle && !IsValidRowHandle(v)) { if (RowCount == 0) return; v = v < 0 ? 0 : RowCount - 1; }
                if (v == focused) { SyncGridFocus(); return; }
                PostRowEdit();   // the row may move to its place now
                int prev = focused;
                focused = v;
                if (!OptionsSelection.MultiSelect) selected.Clear();
                SyncGridFocus();
                OnFocusedRowChanged(prev, v);
            }
        }
        GridColumn focusedColumn;
        public GridColumn FocusedColumn
        {
            get => focusedColumn ?? Ordered().FirstOrDefault();
            set { focusedColumn = value; SyncGridFocus(); }
        }
        void SyncGridFocus()
        {
            var g = GridControl?.Grid;
            if (g == null || syncing || g.RowCount != RowCount || !IsValidRowHandle(focused)) return;
            var gc = GridColumnOf(FocusedColumn) ?? g.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Visible);
            if (gc == null) return;
            syncing = true;
            try { g.CurrentCell = g.Rows[focused].Cells[gc.Index]; } catch (InvalidOperationException) { } finally { syncing = false; }
        }
        DataGridViewColumn GridColumnOf(GridColumn c) => c == null ? null : byGridCol.FirstOrDefault(p => p.Value == c).Key;
        public void MoveFirst() => FocusedRowHandle = 0;
        public void MoveLast() => FocusedRowHandle = RowCount - 1;
        public void MoveNext() => FocusedRowHandle = focused + 1;
        public void MovePrev() => FocusedRowHandle = focused - 1;
        public void MoveBy(int n) => FocusedRowHandle = focused + n;

        bool GridBound => GridControl != null && GridControl.Grid.RowCount == RowCount && RowCount > 0 && GridControl.Grid.DataSource != null;
        public int[] GetSelectedRows()
        {
            if (GridBound)
            {
                var g = GridControl.Grid;
                var rows = g.SelectedRows.Count > 0 ? g.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index) : g.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex);
                var r2 = rows.Distinct().OrderBy(i => i).ToArray();
                if (r2.Length > 0 || !IsValidRowHandle(focused)) return r2;
            }
            if (selected.Count > 0) return selected.OrderBy(i => i).ToArray();
            return IsValidRowHandle(focused) ? new[] { focused } : new int[0];
        }
        public int SelectedRowsCount => GetSelectedRows().Length;
        public void SelectRow(int h)
        {
            if (!IsValidRowHandle(h)) return;
            selected.Add(h);
            if (GridBound) GridControl.Grid.Rows[h].Selected = true;
        }
        public void UnselectRow(int h) { selected.Remove(h); if (GridBound && IsValidRowHandle(h)) GridControl.Grid.Rows[h].Selected = false; }
        public bool IsRowSelected(int h) => GetSelectedRows().Contains(h);
        public void ClearSelection() { selected.Clear(); if (GridControl != null) GridControl.Grid.ClearSelection(); }
        public void SelectAll() { for (int i = 0; i < RowCount; i++) selected.Add(i); if (GridControl != null && GridBound) GridControl.Grid.SelectAll(); }
        public void SelectRange(int a, int b) { for (int i = Math.Min(a, b); i <= Math.Max(a, b); i++) SelectRow(i); }

        // ---- row changes ----
        public void DeleteRow(int h)
        {
            PostRowEdit();
            var item = GetRow(h);
            if (item is DataRowView drv) drv.Delete();
            else if (item != null && !list.IsFixedSize && !list.IsReadOnly) list.RemoveAt(h);
            if (!(list is IBindingList)) { selected.Clear(); OnListChanged(list, new ListChangedEventArgs(ListChangedType.Reset, -1)); LayoutChanged(); }
        }
        public void DeleteSelectedRows() { foreach (var h in GetSelectedRows().OrderByDescending(i => i)) DeleteRow(h); selected.Clear(); }
        public void AddNewRow()
        {
            if (list is IBindingList bl && bl.AllowNew)
            {
                var o = bl.AddNew();
                (o as IEditableObject)?.EndEdit();
                FocusedRowHandle = list.IndexOf(o) >= 0 ? list.IndexOf(o) : RowCount - 1;
            }
        }
        public bool UpdateCurrentRow() { CloseEditor(); PostRowEdit(); return true; }
        // Values set in the focused row stay in the row's edit until the focus leaves it (or UpdateCurrentRow),
        // as the grid posts a focused row's changes: until then the row keeps its place in a sorted source.
        DataRow editRow;
        void PostRowEdit()
        {
            var r = editRow;
            editRow = null;
            if (r != null && r.HasVersion(DataRowVersion.Proposed)) r.EndEdit();
        }
        public override void RefreshData() { GridControl?.Grid.Refresh(); }
        public void RefreshRow(int h) { if (GridBound && IsValidRowHandle(h)) GridControl.Grid.InvalidateRow(h); }

        // ---- editing: a repository item's own editor placed over the cell, else the DataGridView's cell editor ----
        BaseEdit inplace;
        int inplaceRow;
        GridColumn inplaceCol;
        bool inplaceCancel, inplacePending;
        object inplaceStart;
        public BaseEdit ActiveEditor => inplace ?? GridControl?.Grid.EditingControl as BaseEdit;
        public object EditingValue
        {
            get => inplace != null ? inplace.EditValue : GridControl?.Grid.CurrentCell?.EditedFormattedValue;
            set { if (inplace != null) inplace.EditValue = value; else { var c = GridControl?.Grid.CurrentCell; if (c != null) c.Value = value; } }
        }
        public bool IsEditing => inplace != null || GridControl != null && GridControl.Grid.IsCurrentCellInEditMode;
        public void CloseEditor() { if (inplace != null) CloseInPlace(true); else if (IsEditing) GridControl.Grid.EndEdit(); }
        public bool PostEditor() { if (inplace != null) { Commit(); return true; } if (IsEditing) GridControl.Grid.CommitEdit(DataGridViewDataErrorContexts.Commit); return true; }
        public void HideEditor() { if (inplace != null) { CloseInPlace(false); return; } if (IsEditing) GridControl.Grid.CancelEdit(); GridControl?.Grid.EndEdit(); }
        public void ShowEditor() { if (GridBound) GridControl.Grid.BeginEdit(true); }

        /// <summary>Items edited in their own editor over the cell (all but check boxes and pictures).</summary>
        static bool InPlace(RepositoryItem item) => item != null && !Late.Is(item, "RepositoryItemCheckEdit") && !Late.Is(item, "RepositoryItemPictureEdit");

        /// <summary>Opens the item's editor over the cell; it uses the item itself as its Properties,
        /// so the item's events (EditValueChanged, ProcessNewValue ...) fire from it.</summary>
        void ShowInPlace(int row, int ci, GridColumn col, RepositoryItem item, BaseEdit ed)
        {
            inplacePending = false;
            var g = GridControl.Grid;
            if (inplace != null) CloseInPlace(true);
            var field = typeof(BaseEdit).GetField("props", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            if (field != null && field.FieldType.IsInstanceOfType(item)) { field.SetValue(ed, item); item.owner = ed; ed.OnPropertiesChanged(); }
            else ed.Properties.Assign(item);
            var v = GetRowCellValue(row, col);
            ed.EditValue = v is DBNull ? null : v;
            inplaceStart = ed.EditValue;   // the value as the editor holds it: unchanged means nothing to write back
            ed.Bounds = g.GetCellDisplayRectangle(ci, row, false);
            inplace = ed; inplaceRow = row; inplaceCol = col; inplaceCancel = false;
            ed.Validated += (s, e) => { if (inplace == ed) EndInPlace(!inplaceCancel); };
            g.Controls.Add(ed);
            ed.BringToFront();
            ed.Focus();
            ShownEditor?.Invoke(this, EventArgs.Empty);
        }
        /// <summary>True while an editor is open over a cell.</summary>
        internal bool InPlaceOpen => inplace != null;
        /// <summary>Closes the editor over the cell: validated (ProcessNewValue ...) and written back, or dropped.</summary>
        internal bool CloseInPlace(bool commit)
        {
            var ed = inplace;
            if (ed == null) return true;
            if (commit) { if (!ed.DoValidate()) return false; }
            else inplaceCancel = true;
            if (inplace == ed) EndInPlace(commit);
            return true;
        }
        void Commit()
        {
            var v = inplace.EditValue;
            if (Equals(v, inplaceStart) || Convert.ToString(v) == Convert.ToString(inplaceStart) && (v == null) == (inplaceStart == null)) return;
            var old = GetRowCellValue(inplaceRow, inplaceCol);
            if (!Equals(v ?? DBNull.Value, old ?? DBNull.Value) && Convert.ToString(v) != Convert.ToString(old)) SetRowCellValue(inplaceRow, inplaceCol, v);
        }
        bool closing;
        void EndInPlace(bool commit)
        {
            var ed = inplace;
            if (ed == null || closing) return;
            closing = true;
            try
            {
                if (commit && !inplaceCancel) Commit();
                else ed.EditValue = inplaceStart;   // dropped: the editor holds its first value again (nothing left to validate)
                // Focus goes back to the grid while the editor is still the active one, so the
                // validation Mono runs for the leaving editor finds it (ActiveEditor) in place.
                if (ed.ContainsFocus) GridControl.Grid.Focus();
                inplace = null; inplaceCancel = false;
                GridControl.Grid.Controls.Remove(ed);
            }
            finally { closing = false; }
            if (ed.Properties.OwnerEdit == ed) ed.Properties.owner = null;
            GridControl.Grid.Invalidate();
            HiddenEditor?.Invoke(this, EventArgs.Empty);
        }
        public bool Editable => OptionsBehavior.Editable && !OptionsBehavior.ReadOnly;

        // ---- sorting, filtering ----
        internal void ApplySort()
        {
            if (!(list is DataView dv)) return;
            var keys = Columns.Where(c => c.GroupIndex >= 0).OrderBy(c => c.GroupIndex).Select(c => c.FieldName + (c.SortOrder == DevExpress.Data.ColumnSortOrder.Descending ? " DESC" : ""))
                .Concat(Columns.Where(c => c.GroupIndex < 0 && c.SortOrder != DevExpress.Data.ColumnSortOrder.None).OrderBy(c => c.SortIndex)
                .Select(c => c.FieldName + (c.SortOrder == DevExpress.Data.ColumnSortOrder.Descending ? " DESC" : "")))
                .Where(k => dv.Table.Columns.Contains(k.Split(' ')[0])).Select(k => "[" + k.Replace(" DESC", "] DESC").TrimEnd() + (k.EndsWith(" DESC") ? "" : "]"));
            var s = string.Join(", ", keys);
            if (s.Length == 0) s = sourceSort;   // without sorted columns the rows keep the data source's own order
            if (dv.Sort != s) dv.Sort = s;
        }
        string sourceSort = "";
        public void ClearSorting() { foreach (var c in Columns) c.SortOrder = DevExpress.Data.ColumnSortOrder.None; }
        public void ClearGrouping() { foreach (var c in Columns) c.GroupIndex = -1; }
        public string ActiveFilterString
        {
            get => (list as DataView)?.RowFilter ?? "";
            set { if (list is DataView dv) dv.RowFilter = value ?? ""; }
        }
        public bool ActiveFilterEnabled { get; set; } = true;
        public string FindFilterText { get; set; }
        internal bool FindPanelVisible;
        public void ShowFindPanel() { FindPanelVisible = true; GridControl?.ShowFind(true); }
        public void HideFindPanel() { FindPanelVisible = false; GridControl?.ShowFind(false); ApplyFindFilter(""); }
        public bool IsFindPanelVisible => FindPanelVisible;
        /// <summary>Keeps the rows where any visible column's text contains <paramref name="text"/>.</summary>
        public void ApplyFindFilter(string text)
        {
            FindFilterText = text;
            if (!(DataList is DataView dv)) return;
            if (string.IsNullOrEmpty(text)) { dv.RowFilter = ""; return; }
            var esc = text.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]");
            dv.RowFilter = string.Join(" OR ", Ordered().Where(c => dv.Table.Columns.Contains(c.FieldName))
                .Select(c => "CONVERT([" + c.FieldName + "], System.String) LIKE '%" + esc + "%'"));
        }

        public void ClearColumnsFilter() => ActiveFilterString = "";

        // ---- events ----
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event EventHandler FocusedColumnChanged, SelectionChanged, ShownEditor, HiddenEditor, ColumnFilterChanged;
        public event CellValueChangedEventHandler CellValueChanged, CellValueChanging;
        public event CancelEventHandler ShowingEditor;
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        protected void OnFocusedRowChanged(int prev, int now) => FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, now));
        protected void OnCellValueChanged(int h, GridColumn c, object v) => CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(h, c, v));

        /// <summary>Behaviour and selection options go straight to the shown grid (no new layout, an open editor stays).</summary>
        void OptionsChanged()
        {
            var g = GridControl?.Grid;
            if (g == null || GridControl.MainView != this || !g.IsHandleCreated) { LayoutChanged(); return; }
            syncing = true;
            try
            {
                ApplyOptions(g);
                if (!g.ReadOnly) foreach (var p in byGridCol) p.Key.ReadOnly = !p.Value.OptionsColumn.AllowEdit || p.Value.OptionsColumn.ReadOnly;
            }
            finally { syncing = false; }
        }

        // ---- layout into the DataGridView ----
        public override void LayoutChanged()
        {
            var g = GridControl?.Grid;
            if (g == null || updating > 0 || layoutPending || !g.IsHandleCreated) return;
            layoutPending = true;
            g.BeginInvoke((Action)Rebuild);
        }

        /// <summary>Lays the visible columns and options into the DataGridView now.</summary>
        internal void Rebuild()
        {
            layoutPending = false;
            var g = GridControl?.Grid;
            if (g == null || GridControl.MainView != this) return;
            syncing = true;
            try
            {
                if (g.IsCurrentCellInEditMode) g.EndEdit();
                if (!ReferenceEquals(g.DataSource, list)) { g.DataSource = null; g.Columns.Clear(); byGridCol.Clear(); g.DataSource = list; }
                g.Columns.Clear();
                byGridCol.Clear();
                ApplyOptions(g);
                foreach (var c in ShownColumns())
                {
                    var ft = FieldType(c.FieldName);
                    var gc = c.ColumnEdit != null ? MakeColumn(c.ColumnEdit) : ft == typeof(bool) ? new DataGridViewCheckBoxColumn()
                        : ft == typeof(byte[]) || typeof(Image).IsAssignableFrom(ft ?? typeof(object)) ? new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom } : MakeColumn(null);
                    gc.DataPropertyName = c.FieldName;
                    gc.Name = string.IsNullOrEmpty(c.Name) ? c.FieldName : c.Name;
                    gc.HeaderText = c.OptionsColumn.ShowCaption ? c.Caption : "";
                    gc.ReadOnly = !c.OptionsColumn.AllowEdit || c.OptionsColumn.ReadOnly;
                    gc.SortMode = c.OptionsColumn.AllowSort && AllowSort && !GroupColumns.Any() ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;   // a header sort would break the groups
                    gc.Frozen = c.Fixed == FixedStyle.Left;
                    gc.Resizable = c.OptionsColumn.AllowSize ? DataGridViewTriState.True : DataGridViewTriState.False;
                    gc.MinimumWidth = Math.Max(2, c.MinWidth);
                    gc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None; gc.Width = Math.Max(gc.MinimumWidth, c.Width);   // with AutoWidth, FitColumns then shares the grid's width
                    if (c.AppearanceCell.Options.UseFont) gc.DefaultCellStyle.Font = c.AppearanceCell.Font;
                    if (c.AppearanceCell.Options.UseForeColor) gc.DefaultCellStyle.ForeColor = c.AppearanceCell.ForeColor;
                    if (c.AppearanceCell.Options.UseBackColor) gc.DefaultCellStyle.BackColor = c.AppearanceCell.BackColor;
                    if (c.AppearanceCell.TextOptions.WordWrap == WordWrap.Wrap) gc.DefaultCellStyle.WrapMode = DataGridViewTriState.True;
                    gc.DefaultCellStyle.Alignment = Align(c.AppearanceCell.TextOptions.HAlignment);
                    gc.HeaderCell.Style.Alignment = Align(c.AppearanceHeader.TextOptions.HAlignment);
                    g.Columns.Add(gc);
                    byGridCol[gc] = c;
                }
                ApplyCellEdits(g);
                UpdateFooter();
            }
            finally { syncing = false; }
            FitColumns();
            SyncGridFocus();
        }

        /// <summary>With AutoWidth the columns share the grid's width by their Width, none narrower than its
        /// MinWidth, and FixedWidth ones keep theirs. The DataGridView's own Fill mode rounds each column on its
        /// own, so the row can come out a pixel or two wider than the grid and show a horizontal scroll bar.</summary>
        internal void FitColumns()
        {
            var g = GridControl?.Grid;
            if (g == null || GridControl.MainView != this || !AutoWidth) return;
            var shown = g.Columns.Cast<DataGridViewColumn>().Where(x => x.Visible).ToList();
            var fill = shown.Where(x => byGridCol.TryGetValue(x, out var c) && !c.OptionsColumn.FixedWidth).ToList();
            var vs = g.Controls.OfType<VScrollBar>().FirstOrDefault();
            int room = g.ClientSize.Width - (g.RowHeadersVisible ? g.RowHeadersWidth : 0) - (vs != null && vs.Visible ? vs.Width : 0) - shown.Except(fill).Sum(x => x.Width);
            Func<DataGridViewColumn, double> weight = x => Math.Max(1, byGridCol[x].Width);
            var atMin = new List<DataGridViewColumn>();
            int left; double total;
            while (true)   // a column whose share is under its MinWidth takes its MinWidth; the rest share again
            {
                var rest = fill.Except(atMin).ToList();
                left = room - atMin.Sum(x => x.MinimumWidth);
                total = rest.Sum(weight);
                var under = rest.Where(x => left * weight(x) / total < x.MinimumWidth).ToList();
                if (under.Count == 0) break;
                atMin.AddRange(under);
            }
            double done = 0; int given = 0;
            foreach (var x in fill)
            {
                if (atMin.Contains(x)) { x.Width = x.MinimumWidth; continue; }
                done += weight(x);
                int upTo = (int)Math.Round(left * done / total);   // rounded as a running sum, so the shares add up to the room
                x.Width = Math.Max(x.MinimumWidth, upTo - given);
                given = upTo;
            }
        }

        internal virtual bool ShowFooter => false;
        void UpdateFooter()
        {
            var label = GridControl?.FooterLabel;
            if (label == null) return;
            var texts = ShowFooter ? Ordered().Select(c => FooterText(c, Enumerable.Range(0, RowCount))).Where(t => t != null).ToList() : new List<string>();
            label.Text = string.Join("    ", texts);
            label.Visible = texts.Count > 0;
        }
        internal virtual bool AutoWidth => true;
        internal virtual bool AllowSort => true;
        internal virtual void ApplyOptions(DataGridView g)
        {
            g.ReadOnly = !Editable;
            g.MultiSelect = OptionsSelection.MultiSelect;
            g.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            g.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
        }
        static DataGridViewContentAlignment Align(HorzAlignment h) =>
            h == HorzAlignment.Center ? DataGridViewContentAlignment.MiddleCenter : h == HorzAlignment.Far ? DataGridViewContentAlignment.MiddleRight : DataGridViewContentAlignment.MiddleLeft;

        /// <summary>The DataGridView column kind for a repository item: check box, picture, else text
        /// (other items edit in their own editor over the cell and show their display text).</summary>
        static DataGridViewColumn MakeColumn(RepositoryItem item)
        {
            if (Late.Is(item, "RepositoryItemCheckEdit")) return new DataGridViewCheckBoxColumn { ThreeState = false };
            if (Late.Is(item, "RepositoryItemPictureEdit")) return new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom };
            return new DataGridViewTextBoxColumn();
        }
        static DataGridViewCell MakeCell(RepositoryItem item)
        {
            if (Late.Is(item, "RepositoryItemCheckEdit")) return new DataGridViewCheckBoxCell();
            if (Late.Is(item, "RepositoryItemPictureEdit")) return new DataGridViewImageCell { ImageLayout = DataGridViewImageCellLayout.Zoom };
            return new DataGridViewTextBoxCell();
        }
        static bool SameKind(DataGridViewCell cell, RepositoryItem item) => cell.GetType() == MakeCell(item).GetType();

        /// <summary>Asks CustomRowCellEdit for each cell's repository item once per row and gives the
        /// cell the matching DataGridView cell kind; the item is kept in the cell's Tag.</summary>
        void ApplyCellEdits(DataGridView g)
        {
            if (!(this is GridView gv) || !gv.HasCustomRowCellEdit) return;
            for (int ri = 0; ri < g.RowCount; ri++)
            {
                var r = g.Rows[ri];
                for (int ci = 0; ci < r.Cells.Count; ci++)   // by index: cells get replaced
                {
                    var cell = r.Cells[ci];
                    if (cell.Tag != null || cell.OwningColumn == null || !byGridCol.TryGetValue(cell.OwningColumn, out var col)) continue;   // Mono may leave a cell without a column
                    var item = gv.RaiseCustomRowCellEdit(ri, col, col.ColumnEdit, false);
                    object tag = (object)item ?? DBNull.Value;
                    if (item != null && item != col.ColumnEdit && !SameKind(cell, item)) { var nc = MakeCell(item); r.Cells[ci] = nc; nc.Tag = tag; }
                    else cell.Tag = tag;
                }
            }
        }
        internal RepositoryItem CellItem(DataGridViewCell cell) =>
            cell.Tag as RepositoryItem ?? (cell.OwningColumn != null && byGridCol.TryGetValue(cell.OwningColumn, out var c) ? c.ColumnEdit : null);

        // ---- DataGridView events -> view events ----
        internal override void Attach()
        {
            var g = GridControl.Grid;
            g.CurrentCellChanged += G_CurrentCellChanged;
            g.CellFormatting += G_CellFormatting;
            g.CellPainting += G_CellPainting;
            g.CellBeginEdit += G_CellBeginEdit;
            g.EditingControlShowing += G_EditingControlShowing;
            g.CellEndEdit += G_CellEndEdit;
            g.CellValueChanged += G_CellValueChanged;
            g.CurrentCellDirtyStateChanged += G_DirtyChanged;
            g.CellClick += G_CellClick;
            g.DataBindingComplete += G_DataBindingComplete;
            g.SelectionChanged += G_SelectionChanged;
            g.MouseDown += G_MouseDown; g.MouseUp += G_MouseUp; g.MouseMove += G_MouseMove; g.MouseWheel += G_MouseWheel;
            g.MouseClick += G_MouseClick; g.MouseDoubleClick += G_MouseDoubleClick;
            g.MouseEnter += G_MouseEnter; g.MouseLeave += G_MouseLeave;
            g.KeyDown += G_KeyDown; g.KeyUp += G_KeyUp; g.KeyPress += G_KeyPress;
            g.GotFocus += G_GotFocus; g.LostFocus += G_LostFocus;
            DataChanged();
            if (g.IsHandleCreated) Rebuild();
        }
        internal override void Detach()
        {
            var g = GridControl?.Grid;
            if (g == null) return;
            g.CurrentCellChanged -= G_CurrentCellChanged;
            g.CellFormatting -= G_CellFormatting;
            g.CellPainting -= G_CellPainting;
            g.CellBeginEdit -= G_CellBeginEdit;
            g.EditingControlShowing -= G_EditingControlShowing;
            g.CellEndEdit -= G_CellEndEdit;
            g.CellValueChanged -= G_CellValueChanged;
            g.CurrentCellDirtyStateChanged -= G_DirtyChanged;
            g.CellClick -= G_CellClick;
            g.DataBindingComplete -= G_DataBindingComplete;
            g.SelectionChanged -= G_SelectionChanged;
            g.MouseDown -= G_MouseDown; g.MouseUp -= G_MouseUp; g.MouseMove -= G_MouseMove; g.MouseWheel -= G_MouseWheel;
            g.MouseClick -= G_MouseClick; g.MouseDoubleClick -= G_MouseDoubleClick;
            g.MouseEnter -= G_MouseEnter; g.MouseLeave -= G_MouseLeave;
            g.KeyDown -= G_KeyDown; g.KeyUp -= G_KeyUp; g.KeyPress -= G_KeyPress;
            g.GotFocus -= G_GotFocus; g.LostFocus -= G_LostFocus;
        }

        GridColumn ColOf(int columnIndex)
        {
            var g = GridControl.Grid;
            return columnIndex >= 0 && columnIndex < g.Columns.Count && byGridCol.TryGetValue(g.Columns[columnIndex], out var c) ? c : null;
        }
        bool listChanging;
        void G_CurrentCellChanged(object s, EventArgs e)
        {
            if (syncing || listChanging) return;
            var cell = GridControl.Grid.CurrentCell;
            if (cell == null) return;
            var col = ColOf(cell.ColumnIndex);
            if (col != null && col != focusedColumn) { focusedColumn = col; FocusedColumnChanged?.Invoke(this, EventArgs.Empty); }
            if (cell.RowIndex != focused && IsValidRowHandle(cell.RowIndex))
            {
                int prev = focused; focused = cell.RowIndex;
                OnFocusedRowChanged(prev, focused);
            }
        }
        void G_SelectionChanged(object s, EventArgs e) { if (!syncing) { selected.Clear(); SelectionChanged?.Invoke(this, EventArgs.Empty); } }
        void G_DataBindingComplete(object s, DataGridViewBindingCompleteEventArgs e) { if (!syncing) ApplyCellEdits(GridControl.Grid); SyncGridFocus(); }

        void G_CellFormatting(object s, DataGridViewCellFormattingEventArgs e)
        {
            var col = ColOf(e.ColumnIndex);
            if (col == null || e.RowIndex < 0 || !IsValidRowHandle(e.RowIndex)) return;
            var cell = GridControl.Grid.Rows[e.RowIndex].Cells[e.ColumnIndex];
            if (cell is DataGridViewCheckBoxCell)
            {
                if (!(e.Value is bool)) { e.Value = Truth(e.Value, CellItem(cell)); e.FormattingApplied = true; }
                return;
            }
            if (!(cell is DataGridViewTextBoxCell)) return;
            if (col.GroupIndex >= 0 && !ShowGrouped) { e.Value = GroupCellText(e.RowIndex, col); e.FormattingApplied = true; return; }
            var v = GetRowCellValue(e.RowIndex, col);
            var item = CellItem(cell);
            string def = item != null && col.DisplayFormat.IsEmpty ? ItemText(item, v) : DefaultText(col, v), text = DisplayText(e.RowIndex, col, v, def);
            if (item != null) { e.Value = text; e.FormattingApplied = true; return; }
            if (text != def || !col.DisplayFormat.IsEmpty) { e.Value = text; e.FormattingApplied = true; }
        }
        static string ItemText(RepositoryItem item, object v)
        {
            try { return item.GetDisplayText(v); } catch (Exception) { return v == null || v is DBNull ? "" : Convert.ToString(v); }
        }
        static bool Truth(object v, RepositoryItem item)
        {
            if (v == null || v is DBNull) return false;
            var on = Late.Get(item, "ValueChecked");
            if (on != null && Convert.ToString(on) == Convert.ToString(v)) return true;
            var s = Convert.ToString(v).Trim().ToUpperInvariant();
            return s == "TRUE" || s == "1" || s == "Y" || s == "YES";
        }

        void G_CellPainting(object s, DataGridViewCellPaintingEventArgs e)
        {
            if (!(this is GridView gv) || !gv.HasCustomDraw || e.RowIndex < 0) return;
            var col = ColOf(e.ColumnIndex);
            if (col == null) return;
            var a = new AppearanceObject { BackColor = e.CellStyle.BackColor, ForeColor = e.CellStyle.ForeColor, Font = e.CellStyle.Font };
            bool sel = (e.State & DataGridViewElementStates.Selected) != 0;
            if (sel) { a.BackColor = e.CellStyle.SelectionBackColor; a.ForeColor = e.CellStyle.SelectionForeColor; }
            a.TextOptions.HAlignment = e.CellStyle.Alignment == DataGridViewContentAlignment.MiddleCenter ? HorzAlignment.Center : e.CellStyle.Alignment == DataGridViewContentAlignment.MiddleRight ? HorzAlignment.Far : HorzAlignment.Near;
            string text = Convert.ToString(e.FormattedValue);
            using (var cache = new GraphicsCache(e.Graphics))
            {
                var args = new RowCellCustomDrawEventArgs { Cache = cache, Bounds = e.CellBounds, Appearance = a, RowHandle = e.RowIndex, Column = col, CellValue = e.Value, DisplayText = text };
                e.PaintBackground(e.ClipBounds, sel);   // the row's background is there before a handler draws (and Handled keeps it)
                using (var b = new SolidBrush(a.BackColor)) e.Graphics.FillRectangle(b, Rectangle.Inflate(e.CellBounds, -1, -1));
                gv.RaiseCustomDraw(args);
                if (args.Handled) { e.Handled = true; return; }
                if (!(GridControl.Grid.Rows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewTextBoxCell)) return;
                e.PaintBackground(e.ClipBounds, sel);
                a.FillRectangle(cache, Rectangle.Inflate(e.CellBounds, -1, -1));
                var r = Rectangle.Inflate(e.CellBounds, -2, 0);
                a.DrawString(cache, args.DisplayText ?? "", r);
                e.Handled = true;
            }
        }

        bool reentering;
        void G_CellBeginEdit(object s, DataGridViewCellCancelEventArgs e)
        {
            var col = ColOf(e.ColumnIndex);
            if (col == null) return;
            var ce = new CancelEventArgs();
            if (!col.OptionsColumn.AllowEdit || !col.OptionsColumn.AllowFocus) ce.Cancel = true;
            if (!ce.Cancel) ShowingEditor?.Invoke(this, ce);
            if (ce.Cancel) { e.Cancel = true; return; }
            var g = GridControl.Grid;
            var cell = g.Rows[e.RowIndex].Cells[e.ColumnIndex];
            var item = CellItem(cell);
            if (!reentering && this is GridView gv && gv.HasCustomRowCellEditForEditing) item = gv.RaiseCustomRowCellEdit(e.RowIndex, col, item, true);
            BaseEdit ed = null;
            if (InPlace(item)) try { ed = item.CreateEditor(); } catch (Exception) { }   // no editor: the cell's own text editor is used
            if (ed != null)
            {
                e.Cancel = true;
                int r0 = e.RowIndex, c0 = e.ColumnIndex;
                if (inplacePending || inplace != null && inplaceRow == r0 && inplaceCol == col) return;   // already open (or opening) there
                inplacePending = true;
                g.BeginInvoke((Action)(() => ShowInPlace(r0, c0, col, item, ed)));
                return;
            }
            if (item == null || item == CellItem(cell)) return;
            // A different editor for this edit: the cell takes the matching kind, then editing starts again.
            e.Cancel = true;
            int row = e.RowIndex, ci = e.ColumnIndex;
            g.BeginInvoke((Action)(() =>
            {
                var c = g.Rows[row].Cells[ci];
                if (!SameKind(c, item)) { var nc = MakeCell(item); g.Rows[row].Cells[ci] = nc; c = nc; }
                c.Tag = item;
                reentering = true;
                try { g.CurrentCell = c; g.BeginEdit(true); } finally { reentering = false; }
            }));
        }
        void G_EditingControlShowing(object s, DataGridViewEditingControlShowingEventArgs e) => ShownEditor?.Invoke(this, EventArgs.Empty);
        void G_CellEndEdit(object s, DataGridViewCellEventArgs e) => HiddenEditor?.Invoke(this, EventArgs.Empty);
        void G_DirtyChanged(object s, EventArgs e)
        {
            var g = GridControl.Grid;
            if (g.IsCurrentCellDirty && (g.CurrentCell is DataGridViewCheckBoxCell || g.CurrentCell is DataGridViewComboBoxCell)) g.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }
        void G_CellValueChanged(object s, DataGridViewCellEventArgs e)
        {
            if (settingValue || syncing || e.RowIndex < 0) return;
            var col = ColOf(e.ColumnIndex);
            if (col == null) return;
            // A check box column over text or numbers keeps the value kind of its data.
            var cell = GridControl.Grid.Rows[e.RowIndex].Cells[e.ColumnIndex];
            if (cell is DataGridViewCheckBoxCell && cell.Value is bool b && GetRow(e.RowIndex) is DataRowView drv && drv.Row.Table.Columns.Contains(col.FieldName))
            {
                var t = drv.Row.Table.Columns[col.FieldName].DataType;
                var on = Late.Get(CellItem(cell), b ? "ValueChecked" : "ValueUnchecked");
                settingValue = true;
                try
                {
                    if (on != null && t.IsInstanceOfType(on)) drv.Row[col.FieldName] = on;
                    else if (t == typeof(string)) drv.Row[col.FieldName] = b ? "True" : "False";
                    else if (t != typeof(bool)) drv.Row[col.FieldName] = Convert.ChangeType(b ? 1 : 0, t);
                }
                catch (Exception) { }
                finally { settingValue = false; }
            }
            OnCellValueChanged(e.RowIndex, col, GetRowCellValue(e.RowIndex, col));
        }
        void G_CellClick(object s, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var g = GridControl.Grid;
            // A click on an editable cell opens its editor (a check box toggles at once).
            if (Editable && !g.Columns[e.ColumnIndex].ReadOnly && !g.IsCurrentCellInEditMode && g.CurrentCell?.RowIndex == e.RowIndex && g.CurrentCell.ColumnIndex == e.ColumnIndex)
            {
                g.BeginEdit(true);
                if (g.CurrentCell is DataGridViewCheckBoxCell cb && g.IsCurrentCellInEditMode) { cb.Value = !(cb.EditedFormattedValue is bool v && v); g.CommitEdit(DataGridViewDataErrorContexts.Commit); g.EndEdit(); }
            }
            var item = CellItem(g.Rows[e.RowIndex].Cells[e.ColumnIndex]);
            if (item != null && Late.Is(item, "RepositoryItemPictureEdit")) item.RaiseClick(item, EventArgs.Empty);
        }
        /// <summary>The inner grid's mouse args with the point in the GridControl's client space (as CalcHitInfo takes it).</summary>
        MouseEventArgs Dx(MouseEventArgs e) => GridControl.ToOwner(e);
        void G_MouseDown(object s, MouseEventArgs e) { if (inplace != null) CloseInPlace(true); RaiseMouse("Down", Dx(e)); }
        void G_MouseUp(object s, MouseEventArgs e) => RaiseMouse("Up", Dx(e));
        void G_MouseMove(object s, MouseEventArgs e) => RaiseMouse("Move", Dx(e));
        void G_MouseWheel(object s, MouseEventArgs e) => RaiseMouse("Wheel", Dx(e));
        void G_MouseClick(object s, MouseEventArgs e) => RaiseClick(Dx(e));
        void G_MouseDoubleClick(object s, MouseEventArgs e) => RaiseDoubleClick(Dx(e));
        void G_MouseEnter(object s, EventArgs e) => RaiseEnterLeave(true);
        void G_MouseLeave(object s, EventArgs e) => RaiseEnterLeave(false);
        void G_KeyDown(object s, KeyEventArgs e) => RaiseKey(true, e);
        void G_KeyUp(object s, KeyEventArgs e) => RaiseKey(false, e);
        void G_KeyPress(object s, KeyPressEventArgs e) => RaiseKeyPress(e);
        void G_GotFocus(object s, EventArgs e) => RaiseFocus(true);
        void G_LostFocus(object s, EventArgs e) => RaiseFocus(false);

        // ---- hit test ----
        internal GridHitInfo HitTest(Point p)
        {
            var hi = new GridHitInfo { HitPoint = p };
            var g = GridControl?.Grid;
            if (g == null) return hi;
            var gp = GridControl.ToGrid(p);
            var h = g.HitTest(gp.X, gp.Y);
            switch (h.Type)
            {
                case DataGridViewHitTestType.Cell:
                    hi.HitTest = GridHitTest.RowCell; hi.RowHandle = h.RowIndex; hi.Column = ColOf(h.ColumnIndex); break;
                case DataGridViewHitTestType.RowHeader:
                    hi.HitTest = GridHitTest.RowIndicator; hi.RowHandle = h.RowIndex; break;
                case DataGridViewHitTestType.ColumnHeader:
                    hi.HitTest = GridHitTest.Column; hi.Column = ColOf(h.ColumnIndex); break;
                case DataGridViewHitTestType.TopLeftHeader:
                    hi.HitTest = GridHitTest.ColumnPanel; break;
                default:
                    hi.HitTest = g.ClientRectangle.Contains(gp) ? GridHitTest.EmptyRow : GridHitTest.None; break;
            }
            return hi;
        }

        // ---- layout save/restore, best fit ----
        public override void SaveLayoutToStream(Stream s)
        {
            var w = new StreamWriter(s);
            foreach (var c in Columns) w.WriteLine(string.Join("\t", c.FieldName, c.Caption, c.Visible, c.VisibleIndex, c.Width, c.AppearanceCell.TextOptions.WordWrap, c.AppearanceHeader.TextOptions.WordWrap));
            SaveExtra(w);
            w.Flush();
        }
        public override void RestoreLayoutFromStream(Stream s)
        {
            var r = new StreamReader(s);
            BeginUpdate();
            string line;
            while ((line = r.ReadLine()) != null)
            {
                var f = line.Split('\t');
                if (f.Length == 2) { RestoreExtra(f[0], f[1]); continue; }
                var c = f.Length >= 7 ? Columns.ColumnByFieldName(f[0]) : null;
                if (c == null) continue;
                c.Caption = f[1]; c.Width = int.Parse(f[4]); c.SetVisibleIndexQuiet(int.Parse(f[3])); c.Visible = bool.Parse(f[2]);
                c.SetVisibleIndexQuiet(int.Parse(f[3]));
                c.AppearanceCell.TextOptions.WordWrap = (WordWrap)Enum.Parse(typeof(WordWrap), f[5]);
                c.AppearanceHeader.TextOptions.WordWrap = (WordWrap)Enum.Parse(typeof(WordWrap), f[6]);
            }
            EndUpdate();
        }
        internal virtual void SaveExtra(TextWriter w) { }
        internal virtual void RestoreExtra(string key, string value) { }

        internal void BestFitColumn(GridColumn c)
        {
            var font = GridControl?.Font ?? Control.DefaultFont;
            int w = TextRenderer.MeasureText(c.Caption ?? "", font).Width + 16;
            for (int h = 0; h < Math.Min(RowCount, 500); h++) w = Math.Max(w, TextRenderer.MeasureText(GetRowCellDisplayText(h, c), font).Width + 10);
            c.Width = w;
        }
        public void BestFitColumns() { BeginUpdate(); foreach (var c in Ordered()) BestFitColumn(c); EndUpdate(); }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    using DevExpress.XtraGrid.Views.Base;

    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }
    public enum GridGroupPanelMode { Default }
    public enum NewItemRowPosition { None, Top, Bottom }

    public delegate void CustomRowCellEditEventHandler(object sender, CustomRowCellEditEventArgs e);

    public class CustomRowCellEditEventArgs : EventArgs
    {
        public CustomRowCellEditEventArgs(int rowHandle, GridColumn column, RepositoryItem item) { RowHandle = rowHandle; Column = column; RepositoryItem = item; }
        public int RowHandle { get; }
        public GridColumn Column { get; }
        public RepositoryItem RepositoryItem { get; set; }
    }

    public class GridOptionsView
    {
        internal Action Changed;
        bool indicator = true, headers = true, autoWidth = true, odd, even, horz = true, vert = true, footer;
        public bool ShowIndicator { get => indicator; set { indicator = value; Changed?.Invoke(); } }
        public bool ShowColumnHeaders { get => headers; set { headers = value; Changed?.Invoke(); } }
        public bool ColumnAutoWidth { get => autoWidth; set { autoWidth = value; Changed?.Invoke(); } }
        public bool EnableAppearanceOddRow { get => odd; set { odd = value; Changed?.Invoke(); } }
        public bool EnableAppearanceEvenRow { get => even; set { even = value; Changed?.Invoke(); } }
        public bool ShowHorzLines { get => horz; set { horz = value; Changed?.Invoke(); } }
        public bool ShowVertLines { get => vert; set { vert = value; Changed?.Invoke(); } }
        public bool ShowHorizontalLines { get => horz; set => ShowHorzLines = value; }
        public bool ShowVerticalLines { get => vert; set => ShowVertLines = value; }
        public bool ShowFooter { get => footer; set { footer = value; Changed?.Invoke(); } }
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowPreview { get; set; }
        public bool ShowPreviewLines { get; set; } = true;
        public bool ShowPreviewRowLines { get => ShowPreviewLines; set => ShowPreviewLines = value; }
        public bool AutoCalcPreviewLineCount { get; set; }
        public bool RowAutoHeight { get; set; }
        public bool ShowAutoFilterRow { get; set; }
        public bool ShowGroupExpandCollapseButtons { get; set; } = true;
        public bool ShowGroupedColumns { get; set; }
        public bool ShowDetailButtons { get; set; } = true;
        public bool ShowViewCaption { get; set; }
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public ShowFilterPanelMode ShowFilterPanelMode { get; set; }
        public NewItemRowPosition NewItemRowPosition { get; set; }
        public DevExpress.Utils.DefaultBoolean ShowButtonMode { get; set; }
        public GridGroupPanelMode GroupPanelMode { get; set; }
    }
    public class GridOptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
        public bool ShowGroupSortSummaryItems { get; set; } = true;
        public bool ShowAutoFilterRowItem { get; set; } = true;
    }
    public class GridOptionsCustomization
    {
        internal Action Changed;
        bool sort = true;
        public bool AllowSort { get => sort; set { sort = value; Changed?.Invoke(); } }
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnResizing { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowQuickHideColumns { get; set; } = true;
        public bool AllowRowSizing { get; set; }
    }
    public class GridOptionsNavigation
    {
        public bool UseTabKey { get; set; } = true;
        public bool EnterMoveNextColumn { get; set; }
        public bool AutoFocusNewRow { get; set; }
        public bool AutoMoveRowFocus { get; set; } = true;
    }
    public class GridOptionsPrint
    {
        public bool UsePrintStyles { get; set; } = true;
        public bool PrintHeader { get; set; } = true;
        public bool PrintFooter { get; set; } = true;
        public bool PrintDetails { get; set; }
        public bool PrintGroupFooter { get; set; } = true;
        public bool PrintHorzLines { get; set; } = true;
        public bool PrintVertLines { get; set; } = true;
        public bool AutoWidth { get; set; } = true;
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
        public bool ExpandAllDetails { get; set; }
        public bool PrintPreview { get; set; }
    }
    public class GridOptionsFind
    {
        public bool AllowFindPanel { get; set; } = true;
        public bool AlwaysVisible { get; set; }
        public bool ShowCloseButton { get; set; } = true;
        public bool ShowFindButton { get; set; } = true;
        public bool ShowClearButton { get; set; } = true;
    }
    public class GridViewAppearances : ViewAppearances { }
    public class GridViewPrintAppearances : ViewAppearances { }

    public class GridView : ColumnView
    {
        int rowHeight = -1;
        public GridView()
        {
            OptionsView.Changed = LayoutChanged;
            OptionsCustomization.Changed = LayoutChanged;
            Appearance.Changed = LayoutChanged;
        }
        public GridView(GridControl grid) : this() { GridControl = grid; }

        public GridOptionsView OptionsView { get; } = new GridOptionsView();
        public GridOptionsMenu OptionsMenu { get; } = new GridOptionsMenu();
        public GridOptionsCustomization OptionsCustomization { get; } = new GridOptionsCustomization();
        public GridOptionsNavigation OptionsNavigation { get; } = new GridOptionsNavigation();
        public GridOptionsPrint OptionsPrint { get; } = new GridOptionsPrint();
        public GridOptionsFind OptionsFind { get; } = new GridOptionsFind();
        public GridViewAppearances Appearance { get; } = new GridViewAppearances();
        public GridViewPrintAppearances AppearancePrint { get; } = new GridViewPrintAppearances();
        public GridViewAppearances PaintAppearance => new GridViewAppearances { Source = Appearance, DefaultFont = () => GridControl?.Font ?? Control.DefaultFont };
        public DrawFocusRectStyle FocusRectStyle { get; set; } = DrawFocusRectStyle.CellFocus;
        public int RowHeight { get => rowHeight; set { rowHeight = value; LayoutChanged(); } }
        public int ColumnPanelRowHeight { get; set; } = -1;
        public int GroupRowHeight { get; set; } = -1;
        public int IndicatorWidth { get; set; } = -1;
        public int FooterPanelHeight { get; set; } = -1;
        public string GroupPanelText { get; set; }
        public GridGroupSummaryItemCollection GroupSummary { get; } = new GridGroupSummaryItemCollection();
        public GridHitInfo CalcHitInfo(Point p) => HitTest(p);
        public GridHitInfo CalcHitInfo(int x, int y) => HitTest(new Point(x, y));
        public void ExpandAllGroups() { }
        public void CollapseAllGroups() { }
        public void ExportToXls(string path) => GridControl?.ExportToXls(path);
        public void ExportToXlsx(string path) => GridControl?.ExportToXlsx(path);
        public void ExportToCsv(string path) => GridControl?.ExportToCsv(path);
        public void ExportToPdf(string path) => GridControl?.ExportToPdf(path);
        public void ExportToText(string path) => GridControl?.ExportToText(path);
        public void ShowPrintPreview() => GridControl?.ShowPrintPreview();
        public void Print() => GridControl?.Print();

        public event CustomRowCellEditEventHandler CustomRowCellEdit, CustomRowCellEditForEditing;
        public event RowCellCustomDrawEventHandler CustomDrawCell, RowCellCustomDraw;
        internal bool HasCustomRowCellEdit => CustomRowCellEdit != null;
        internal bool HasCustomRowCellEditForEditing => CustomRowCellEditForEditing != null;
        internal bool HasCustomDraw => CustomDrawCell != null || RowCellCustomDraw != null;
        internal RepositoryItem RaiseCustomRowCellEdit(int h, GridColumn c, RepositoryItem item, bool forEditing)
        {
            var e = new CustomRowCellEditEventArgs(h, c, item);
            (forEditing ? CustomRowCellEditForEditing : CustomRowCellEdit)?.Invoke(this, e);
            return e.RepositoryItem;
        }
        internal void RaiseCustomDraw(RowCellCustomDrawEventArgs e) { CustomDrawCell?.Invoke(this, e); if (!e.Handled) RowCellCustomDraw?.Invoke(this, e); }

        internal override bool AutoWidth => OptionsView.ColumnAutoWidth;
        internal override bool ShowGrouped => OptionsView.ShowGroupedColumns;
        internal override bool ShowFooter => OptionsView.ShowFooter;
        internal override bool AllowSort => OptionsCustomization.AllowSort;
        internal override void ApplyOptions(DataGridView g)
        {
            base.ApplyOptions(g);
            g.RowHeadersVisible = OptionsView.ShowIndicator;
            g.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            g.AllowUserToOrderColumns = OptionsCustomization.AllowColumnMoving;
            g.AllowUserToResizeColumns = OptionsCustomization.AllowColumnResizing;
            g.CellBorderStyle = OptionsView.ShowHorzLines && OptionsView.ShowVertLines ? DataGridViewCellBorderStyle.Single
                : OptionsView.ShowHorzLines ? DataGridViewCellBorderStyle.SingleHorizontal : OptionsView.ShowVertLines ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
            g.AutoSizeRowsMode = OptionsView.RowAutoHeight ? DataGridViewAutoSizeRowsMode.AllCells : DataGridViewAutoSizeRowsMode.None;
            if (rowHeight > 0) g.RowTemplate.Height = rowHeight;
            foreach (DataGridViewRow r in g.Rows) if (rowHeight > 0 && !OptionsView.RowAutoHeight) r.Height = rowHeight;
            var hp = Appearance.HeaderPanel;
            g.EnableHeadersVisualStyles = !(hp.Options.UseBackColor || hp.Options.UseForeColor);
            if (hp.Options.UseFont) g.ColumnHeadersDefaultCellStyle.Font = hp.Font;
            if (hp.Options.UseBackColor) g.ColumnHeadersDefaultCellStyle.BackColor = hp.BackColor;
            if (hp.Options.UseForeColor) g.ColumnHeadersDefaultCellStyle.ForeColor = hp.ForeColor;
            g.ColumnHeadersDefaultCellStyle.WrapMode = hp.TextOptions.WordWrap == WordWrap.Wrap ? DataGridViewTriState.True : DataGridViewTriState.False;
            var row = Appearance.Row;
            if (row.Options.UseFont) g.DefaultCellStyle.Font = row.Font;
            if (row.Options.UseBackColor) g.DefaultCellStyle.BackColor = row.BackColor;
            if (row.Options.UseForeColor) g.DefaultCellStyle.ForeColor = row.ForeColor;
            var odd = Appearance.OddRow;
            g.AlternatingRowsDefaultCellStyle.BackColor = OptionsView.EnableAppearanceOddRow && odd.Options.UseBackColor ? odd.BackColor
                : OptionsView.EnableAppearanceEvenRow && Appearance.EvenRow.Options.UseBackColor ? Appearance.EvenRow.BackColor : Color.Empty;
            if (Appearance.Empty.Options.UseBackColor) g.BackgroundColor = Appearance.Empty.BackColor;
        }
        internal override void SaveExtra(TextWriter w) { w.WriteLine("RowHeight\t" + RowHeight); w.WriteLine("HeaderWrap\t" + Appearance.HeaderPanel.TextOptions.WordWrap); w.WriteLine("PrintHeaderWrap\t" + AppearancePrint.HeaderPanel.TextOptions.WordWrap); w.WriteLine("RowAutoHeight\t" + OptionsView.RowAutoHeight); }
        internal override void RestoreExtra(string key, string value)
        {
            switch (key)
            {
                case "RowHeight": RowHeight = int.Parse(value); break;
                case "HeaderWrap": Appearance.HeaderPanel.TextOptions.WordWrap = (WordWrap)Enum.Parse(typeof(WordWrap), value); break;
                case "PrintHeaderWrap": AppearancePrint.HeaderPanel.TextOptions.WordWrap = (WordWrap)Enum.Parse(typeof(WordWrap), value); break;
                case "RowAutoHeight": OptionsView.RowAutoHeight = bool.Parse(value); break;
            }
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public enum GridHitTest { None, Column, ColumnPanel, RowCell, RowIndicator, EmptyRow, GroupPanel, Footer, Row, RowEdge, ColumnEdge }

    public class GridHitInfo
    {
        public GridHitTest HitTest { get; internal set; }
        public int RowHandle { get; internal set; } = GridControl.InvalidRowHandle;
        public GridColumn Column { get; internal set; }
        public Point HitPoint { get; internal set; }
        public bool InRow => HitTest == GridHitTest.RowCell || HitTest == GridHitTest.RowIndicator || HitTest == GridHitTest.Row;
        public bool InRowCell => HitTest == GridHitTest.RowCell;
        public bool InColumn => HitTest == GridHitTest.Column;
        public bool InColumnPanel => HitTest == GridHitTest.Column || HitTest == GridHitTest.ColumnPanel;
        public bool InGroupPanel => HitTest == GridHitTest.GroupPanel;
        public bool InFooter => HitTest == GridHitTest.Footer;
        public bool IsValid => HitTest != GridHitTest.None;
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid
{
    public class GridBand
    {
        public string Caption { get; set; }
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public int Width { get; set; }
        public List<BandedGridColumn> Columns { get; } = new List<BandedGridColumn>();
    }
    public class BandedGridColumn : GridColumn { public GridBand OwnerBand { get; set; } }
    /// <summary>A GridView whose columns are grouped under bands; shown as a flat grid.</summary>
    public class BandedGridView : DevExpress.XtraGrid.Views.Grid.GridView
    {
        public List<GridBand> Bands { get; } = new List<GridBand>();
    }
    public class AdvBandedGridView : BandedGridView { }
}

namespace DevExpress.XtraGrid.Views.Card
{
    /// <summary>A view of one card per row; shown as a grid of rows.</summary>
    public class CardView : DevExpress.XtraGrid.Views.Base.ColumnView
    {
        public string CardCaptionFormat { get; set; }
        public int CardWidth { get; set; } = 200;
        public int MaximumCardColumns { get; set; } = -1;
        public int MaximumCardRows { get; set; } = -1;
        public DevExpress.XtraGrid.Views.Base.ViewAppearances Appearance { get; } = new DevExpress.XtraGrid.Views.Base.ViewAppearances();
        public ViewInfo.CardHitInfo CalcHitInfo(Point p) { var h = HitTest(p); return new ViewInfo.CardHitInfo { RowHandle = h.RowHandle, Column = h.Column, InCard = h.InRow }; }
    }
}

namespace DevExpress.XtraGrid.Views.Card.ViewInfo
{
    public class CardHitInfo
    {
        public int RowHandle { get; internal set; } = GridControl.InvalidRowHandle;
        public GridColumn Column { get; internal set; }
        public bool InCard { get; internal set; }
        public bool InField => Column != null;
    }
}

namespace DevExpress.XtraGrid.Menu
{
    using DevExpress.Utils.Menu;
    /// <summary>A grid's popup menu.</summary>
    public class GridViewMenu : DXPopupMenu
    {
        public GridViewMenu(DevExpress.XtraGrid.Views.Grid.GridView view) { View = view; }
        public DevExpress.XtraGrid.Views.Grid.GridView View { get; }
    }
    public class GridViewColumnMenu : GridViewMenu { public GridViewColumnMenu(DevExpress.XtraGrid.Views.Grid.GridView view) : base(view) { } public GridColumn Column { get; set; } }
}

namespace DevExpress.XtraGrid.Views
{
    using DevExpress.XtraGrid.Views.Base;
    /// <summary>Kinds of view a grid level can hold.</summary>
    public enum ViewKind { Grid, BandedGrid, Card }
}
