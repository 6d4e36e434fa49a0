// Stand-in for DevExpress.XtraGrid (GridControl, columns, hit info) of the DevExpress WinForms suite:
// a GridControl is a WinForms control holding a DataGridView that shows the DataSource of its
// MainView; the views (GridView.cs) answer rows, cells, focus and selection from the bound list.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    public class GridControl : UserControl, ISupportInitialize
    {
        public const int InvalidRowHandle = -2147483648;
        public const int NewItemRowHandle = -2147483647;
        public const int AutoFilterRowHandle = -2147483646;

        internal readonly DataGridView Grid;
        readonly TextBox findBox;
        /// <summary>The footer line with the column summaries (GridView.OptionsView.ShowFooter).</summary>
        internal readonly Label FooterLabel;
        readonly Panel findPanel;
        /// <summary>Shows or hides the find box above the rows; its text filters them.</summary>
        internal void ShowFind(bool show)
        {
            findPanel.Visible = show;
            if (show) findBox.Focus(); else findBox.Text = "";
        }
        BaseView mainView;
        object dataSource;
        string dataMember = "";

        public GridControl()
        {
            Grid = new GridDataGridView { Owner = this, Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false,
                AllowUserToDeleteRows = false, AllowUserToResizeRows = false, BackgroundColor = SystemColors.Window,
                BorderStyle = BorderStyle.None, RowHeadersWidth = 24 };
            Grid.DataError += (s, e) => e.ThrowException = false;
            Grid.HandleCreated += (s, e) => mainView?.LayoutChanged();
            Controls.Add(Grid);
            findBox = new TextBox { Dock = DockStyle.Fill };
            findPanel = new Panel { Dock = DockStyle.Top, Height = findBox.PreferredHeight + 6, Padding = new Padding(3), Visible = false };
            findPanel.Controls.Add(findBox);
            Controls.Add(findPanel);
            FooterLabel = new Label { Dock = DockStyle.Bottom, AutoSize = false, Height = 20, TextAlign = ContentAlignment.MiddleRight, Visible = false, BorderStyle = BorderStyle.FixedSingle };
            Controls.Add(FooterLabel);
            findBox.TextChanged += (s, e) => (mainView as DevExpress.XtraGrid.Views.Base.ColumnView)?.ApplyFindFilter(findBox.Text);
            Size = new Size(400, 200);
            // The inner grid's mouse and key events are the GridControl's own (points in its client space).
            Grid.MouseDown += (s, e) => OnMouseDown(ToOwner(e));
            Grid.MouseUp += (s, e) => OnMouseUp(ToOwner(e));
            Grid.MouseMove += (s, e) => OnMouseMove(ToOwner(e));
            Grid.MouseWheel += (s, e) => OnMouseWheel(ToOwner(e));
            Grid.MouseClick += (s, e) => OnClick(ToOwner(e));
            Grid.MouseDoubleClick += (s, e) => OnDoubleClick(ToOwner(e));
            Grid.MouseEnter += (s, e) => OnMouseEnter(e);
            Grid.MouseLeave += (s, e) => OnMouseLeave(e);
            Grid.KeyDown += (s, e) => OnKeyDown(e);
            Grid.KeyUp += (s, e) => OnKeyUp(e);
            Grid.KeyPress += (s, e) => OnKeyPress(e);
        }

        /// <summary>A point of the inner grid in the GridControl's client space.</summary>
        internal Point ToOwner(Point p) => new Point(p.X + Grid.Left, p.Y + Grid.Top);
        /// <summary>A point of the GridControl's client space in the inner grid's.</summary>
        internal Point ToGrid(Point p) => new Point(p.X - Grid.Left, p.Y - Grid.Top);
        internal DXMouseEventArgs ToOwner(MouseEventArgs e) { var p = ToOwner(e.Location); return new DXMouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta); }

        public BaseView MainView
        {
            get => mainView;
            set
            {
                if (mainView == value) return;
                mainView?.Detach();
                mainView = value;
                if (value != null) { value.GridControl = this; if (!ViewCollection.Contains(value)) ViewCollection.Add(value); value.Attach(); }
            }
        }
        public BaseView DefaultView => mainView;
        public BaseView FocusedView { get => mainView; set { } }
        public List<BaseView> ViewCollection { get; } = new List<BaseView>();
        public List<BaseView> Views => ViewCollection;
        public RepositoryItemList RepositoryItems { get; } = new RepositoryItemList();
        public List<object> ExternalRepository { get; } = new List<object>();
        public GridLevelTree LevelTree { get; } = new GridLevelTree();
        public bool UseEmbeddedNavigator { get; set; }
        public bool ShowOnlyPredefinedDetails { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel(null);
        public GridControlNavigator EmbeddedNavigator { get; } = new GridControlNavigator();

        [DefaultValue(null)]
        public object DataSource
        {
            get => dataSource;
            set { dataSource = value; mainView?.DataChanged(); }
        }
        [DefaultValue("")]
        public string DataMember
        {
            get => dataMember;
            set { dataMember = value ?? ""; mainView?.DataChanged(); }
        }

        /// <summary>Raised for each key the grid (or its cell editor) processes; Handled stops the grid's own handling.</summary>
        public event KeyEventHandler ProcessGridKey;
        internal bool RaiseProcessGridKey(KeyEventArgs e) { ProcessGridKey?.Invoke(this, e); return e.Handled; }

        public void RefreshDataSource() => mainView?.DataChanged();
        public void BeginUpdate() => Grid.SuspendLayout();
        public void EndUpdate() { Grid.ResumeLayout(); mainView?.LayoutChanged(); }
        public void BeginInit() { }
        public void EndInit() => mainView?.LayoutChanged();
        public void ForceInitialize() => mainView?.LayoutChanged();

        // Printing and export go through the printing stand-in (the view's rows as a table).
        public void ShowPrintPreview() => DevExpress.XtraPrinting.GridTable.Preview(this, Name);
        public void ShowRibbonPrintPreview() => ShowPrintPreview();
        public void Print() => ShowPrintPreview();
        public void ExportToCsv(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "csv");
        public void ExportToText(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "txt");
        public void ExportToPdf(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "pdf");
        public void ExportToXls(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "xls");
        public void ExportToXlsx(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "xlsx");
        public void ExportToHtml(string path) => DevExpress.XtraPrinting.Exporter.Write(DevExpress.XtraPrinting.GridTable.From(this), path, "html");

        public class RepositoryItemList : List<RepositoryItem>
        {
            public void AddRange(RepositoryItem[] items) => base.AddRange(items);
            /// <summary>Adds a new repository item for the editor named <paramref name="editorName"/> (e.g. "TextEdit").</summary>
            public RepositoryItem Add(string editorName)
            {
                var t = typeof(RepositoryItem).Assembly.GetType("DevExpress.XtraEditors.Repository.RepositoryItem" + editorName) ?? typeof(RepositoryItemTextEdit);
                var item = (RepositoryItem)Activator.CreateInstance(t);
                Add(item);
                return item;
            }
        }
    }

    /// <summary>The DataGridView inside a GridControl; double-buffered.</summary>
    internal class GridDataGridView : DataGridView
    {
        internal GridControl Owner;
        public GridDataGridView()
        {
            DoubleBuffered = true;
            foreach (var s in Controls.OfType<VScrollBar>()) s.VisibleChanged += (o, e) => FitColumns();   // the columns' room changes
        }
        protected override void OnLayout(LayoutEventArgs e) { base.OnLayout(e); FitColumns(); }
        void FitColumns() => (Owner?.MainView as DevExpress.XtraGrid.Views.Base.ColumnView)?.FitColumns();
        protected override bool ProcessDataGridViewKey(KeyEventArgs e) => Owner.RaiseProcessGridKey(e) || base.ProcessDataGridViewKey(e);
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Keys of an editor open over a cell: Enter closes it keeping the value, Escape drops the
            // value, Tab keeps it and moves on; other keys stay the editor's.
            if (Owner.MainView is DevExpress.XtraGrid.Views.Base.ColumnView v && v.InPlaceOpen)
            {
                if (Owner.RaiseProcessGridKey(new KeyEventArgs(keyData))) return true;
                var k = keyData & Keys.KeyCode;
                if (k != Keys.Enter && k != Keys.Escape && k != Keys.Tab) return false;
                if (!v.CloseInPlace(k != Keys.Escape)) return true;
                Focus();
                return k != Keys.Tab || base.ProcessDialogKey(keyData);
            }
            return IsCurrentCellInEditMode && Owner.RaiseProcessGridKey(new KeyEventArgs(keyData)) || base.ProcessDialogKey(keyData);
        }
    }

    /// <summary>The grid's record navigator (not shown here: UseEmbeddedNavigator is off in the parts); designers set its Margin.</summary>
    public class GridControlNavigator { public Padding Margin { get; set; } }

    public class GridLevelTree { public List<GridLevelNode> Nodes { get; } = new List<GridLevelNode>(); }
    public class GridLevelNode { public string RelationName { get; set; } public BaseView LevelTemplate { get; set; } }

    /// <summary>Late-bound access to members of the editor types (the other half of the stand-in).</summary>
    internal static class Late
    {
        public static object Get(object o, string name)
        {
            var p = o?.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance);
            try { return p?.GetValue(o); } catch { return null; }
        }
        public static bool Is(object o, string typeName) { for (var t = o?.GetType(); t != null; t = t.BaseType) if (t.Name == typeName) return true; return false; }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public enum FixedStyle { None, Left, Right }
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }

    public class OptionsColumn
    {
        internal Action Changed;
        bool allowEdit = true, readOnly, allowFocus = true, showCaption = true;
        public bool AllowEdit { get => allowEdit; set { allowEdit = value; Changed?.Invoke(); } }
        public bool ReadOnly { get => readOnly; set { readOnly = value; Changed?.Invoke(); } }
        public bool AllowFocus { get => allowFocus; set { allowFocus = value; Changed?.Invoke(); } }
        public bool ShowCaption { get => showCaption; set { showCaption = value; Changed?.Invoke(); } }
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool FixedWidth { get; set; }
        public bool AllowShowHide { get; set; } = true;
        public bool ShowInCustomizationForm { get; set; } = true;
        public bool AllowIncrementalSearch { get; set; } = true;
        public bool TabStop { get; set; } = true;
    }
    public class OptionsColumnFilter { public bool AllowFilter { get; set; } = true; public bool AllowAutoFilter { get; set; } = true; }

    public class GridColumnSummaryItem : GridSummaryItem
    {
        public GridColumnSummaryItem() { }
        public GridColumnSummaryItem(DevExpress.Data.SummaryItemType type, string field, string format) : base(type, field, format) { }
    }

    public class GridColumn : Component
    {
        internal ColumnView view;
        string caption, fieldName = "";
        bool visible;
        int visibleIndex = -1, width = 75;
        RepositoryItem edit;
        DevExpress.Data.ColumnSortOrder sortOrder;
        int groupIndex = -1;

        public GridColumn()
        {
            OptionsColumn.Changed = Changed;
            AppearanceCell.Changed += (s, e) => Changed();
            AppearanceHeader.Changed += (s, e) => Changed();
        }
        void Changed() => view?.LayoutChanged();

        public string Name { get; set; } = "";
        public string Caption { get => caption ?? fieldName; set { caption = value; Changed(); } }
        public string CustomizationCaption { get; set; }
        public string FieldName { get => fieldName; set { fieldName = value ?? ""; Changed(); } }
        public bool Visible
        {
            get => visible;
            set
            {
                if (visible == value) return;
                visible = value;
                if (value && visibleIndex < 0) visibleIndex = view == null ? 0 : view.Columns.Where(c => c.visible).Select(c => c.visibleIndex).DefaultIfEmpty(-1).Max() + 1;
                if (!value) visibleIndex = -1;
                Changed();
            }
        }
        /// <summary>Position among visible columns; -1 hides the column.</summary>
        public int VisibleIndex
        {
            get => visibleIndex;
            set
            {
                visibleIndex = value; visible = value >= 0;
                if (view != null && value >= 0)   // the others at that position and after move right
                    foreach (var c in view.Columns) if (c != this && c.visible && c.visibleIndex >= value) c.visibleIndex++;
                view?.Renumber();
                Changed();
            }
        }
        internal void SetVisibleIndexQuiet(int i) => visibleIndex = i;
        public int Width { get => width; set { width = value; Changed(); } }
        public int MinWidth { get; set; } = 20;
        public int MaxWidth { get; set; }
        public int AbsoluteIndex => view?.Columns.IndexOf(this) ?? -1;
        public RepositoryItem ColumnEdit { get => edit; set { edit = value; Changed(); } }
        public RepositoryItem RealColumnEdit => edit;
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public OptionsColumnFilter OptionsFilter { get; } = new OptionsColumnFilter();
        public AppearanceObjectEx AppearanceCell { get; } = new AppearanceObjectEx();
        public AppearanceObjectEx AppearanceHeader { get; } = new AppearanceObjectEx();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public GridColumnSummaryItem SummaryItem { get; } = new GridColumnSummaryItem();
        public FixedStyle Fixed { get; set; }
        public ColumnSortMode SortMode { get; set; }
        public DevExpress.Data.ColumnSortOrder SortOrder { get => sortOrder; set { sortOrder = value; view?.ApplySort(); } }
        public int SortIndex { get; set; } = -1;
        public int GroupIndex { get => groupIndex; set { groupIndex = value; view?.ApplySort(); } }
        public DevExpress.Data.UnboundColumnType UnboundType { get; set; }
        public string ToolTip { get; set; }
        public object Tag { get; set; }
        public ColumnView View => view;
        public Type ColumnType => view?.FieldType(fieldName) ?? typeof(object);
        public bool ReadOnly => OptionsColumn.ReadOnly;

        public void BestFit() => view?.BestFitColumn(this);
        public override string ToString() => Caption;
    }

    public class GridColumnCollection : CollectionBase, IEnumerable<GridColumn>
    {
        readonly ColumnView view;
        internal GridColumnCollection(ColumnView v) { view = v; }
        public ColumnView View => view;

        public GridColumn this[int index] => (GridColumn)List[index];
        /// <summary>The column whose FieldName (else Name) is <paramref name="fieldName"/>; Nothing if none.</summary>
        public GridColumn this[string fieldName] => ColumnByFieldName(fieldName) ?? ColumnByName(fieldName);

        public GridColumn ColumnByFieldName(string f) => this.FirstOrDefault(c => string.Equals(c.FieldName, f, StringComparison.OrdinalIgnoreCase));
        public GridColumn ColumnByName(string n) => this.FirstOrDefault(c => string.Equals(c.Name, n, StringComparison.OrdinalIgnoreCase));
        public int Add(GridColumn c) { int i = List.Add(c); return i; }
        public GridColumn AddField(string field) { var c = new GridColumn { FieldName = field }; Add(c); return c; }
        public GridColumn AddVisible(string field) { var c = AddField(field); c.Visible = true; return c; }
        public GridColumn AddVisible(string field, string caption) { var c = AddVisible(field); c.Caption = caption; return c; }
        public void AddRange(GridColumn[] cols) { foreach (var c in cols) Add(c); }
        public bool Contains(GridColumn c) => c != null && List.Contains(c);
        public int IndexOf(GridColumn c) => List.IndexOf(c);
        public void Remove(GridColumn c) { if (Contains(c)) List.Remove(c); }
        public void Insert(int i, GridColumn c) => List.Insert(i, c);

        protected override void OnInsertComplete(int index, object value) { ((GridColumn)value).view = view; view.LayoutChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((GridColumn)value).view = null; view.LayoutChanged(); }
        protected override void OnClearComplete() => view.LayoutChanged();
        public new IEnumerator<GridColumn> GetEnumerator() { foreach (GridColumn c in List) yield return c; }
    }
}

namespace DevExpress.XtraGrid
{
    public class GridSummaryItem
    {
        public GridSummaryItem() { }
        public GridSummaryItem(DevExpress.Data.SummaryItemType type, string field, string format) { SummaryType = type; FieldName = field; DisplayFormat = format; }
        public DevExpress.Data.SummaryItemType SummaryType { get; set; } = DevExpress.Data.SummaryItemType.None;
        public string FieldName { get; set; }
        public string DisplayFormat { get; set; }
        public object Tag { get; set; }
        public GridColumn ShowInGroupColumnFooter { get; set; }
        public object SummaryValue { get; internal set; }
        public void SetSummary(DevExpress.Data.SummaryItemType type, string format) { SummaryType = type; DisplayFormat = format; }

        /// <summary>Computes the summary over the given values and returns its display text.</summary>
        internal string Compute(IEnumerable<object> values)
        {
            var vals = values.Where(v => v != null && !(v is DBNull)).ToList();
            var nums = vals.Select(v => decimal.TryParse(Convert.ToString(v), out var d) ? d : 0m).ToList();
            switch (SummaryType)
            {
                case DevExpress.Data.SummaryItemType.Count: SummaryValue = vals.Count; break;
                case DevExpress.Data.SummaryItemType.Sum: SummaryValue = nums.Sum(); break;
                case DevExpress.Data.SummaryItemType.Average: SummaryValue = nums.Count == 0 ? 0m : nums.Average(); break;
                case DevExpress.Data.SummaryItemType.Min: SummaryValue = nums.Count == 0 ? 0m : nums.Min(); break;
                case DevExpress.Data.SummaryItemType.Max: SummaryValue = nums.Count == 0 ? 0m : nums.Max(); break;
                default: return null;
            }
            var f = string.IsNullOrEmpty(DisplayFormat) ? "{0}" : DisplayFormat.Contains("{") ? DisplayFormat : "{0:" + DisplayFormat + "}";
            try { return string.Format(f, SummaryValue); } catch (FormatException) { return Convert.ToString(SummaryValue); }
        }
    }
    public class GridGroupSummaryItem : GridSummaryItem { }
    public class GridGroupSummaryItemCollection : List<GridSummaryItem>
    {
        public GridGroupSummaryItem Add() { var i = new GridGroupSummaryItem(); base.Add(i); return i; }
        public GridGroupSummaryItem Add(DevExpress.Data.SummaryItemType type, string field, GridColumn showIn, string format)
        { var i = new GridGroupSummaryItem { SummaryType = type, FieldName = field, ShowInGroupColumnFooter = showIn, DisplayFormat = format }; base.Add(i); return i; }
    }
}
