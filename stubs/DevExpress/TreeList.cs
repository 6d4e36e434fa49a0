// Stand-in for DevExpress.XtraTreeList (TreeList, nodes, columns, node operations, events) of the
// DevExpress WinForms suite, on a WinForms TreeView: each node keeps one value per column and shows
// the texts of the visible columns; bound mode builds the nodes from DataSource rows through
// KeyFieldName/ParentFieldName.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;
using DevExpress.XtraTreeList.Nodes.Operations;

namespace DevExpress.XtraTreeList
{
    public enum LineStyle { None, Percent50, Dark, Solid, Light, Wide, Large }
    public enum HitInfoType { None, Cell, Button, StateImage, SelectImage, Column, Empty, RowIndicator, Row, NodeCheckBox }

    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);
    public delegate void NodeEventHandler(object sender, NodeEventArgs e);
    public delegate void BeforeExpandEventHandler(object sender, BeforeExpandEventArgs e);
    public delegate void BeforeCollapseEventHandler(object sender, BeforeCollapseEventArgs e);
    public delegate void CheckNodeEventHandler(object sender, CheckNodeEventArgs e);

    public class NodeEventArgs : EventArgs { public NodeEventArgs(TreeListNode node) { Node = node; } public TreeListNode Node { get; } }
    public class FocusedNodeChangedEventArgs : NodeEventArgs { public FocusedNodeChangedEventArgs(TreeListNode old, TreeListNode node) : base(node) { OldNode = old; } public TreeListNode OldNode { get; } }
    public class BeforeExpandEventArgs : NodeEventArgs { public BeforeExpandEventArgs(TreeListNode n) : base(n) { } public bool CanExpand { get; set; } = true; }
    public class BeforeCollapseEventArgs : NodeEventArgs { public BeforeCollapseEventArgs(TreeListNode n) : base(n) { } public bool CanCollapse { get; set; } = true; }
    public class CheckNodeEventArgs : NodeEventArgs { public CheckNodeEventArgs(TreeListNode n, CheckState prev, CheckState state) : base(n) { PrevState = prev; State = state; } public CheckState PrevState { get; } public CheckState State { get; set; } public bool CanCheck { get; set; } = true; }

    public class TreeListHitInfo
    {
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        public HitInfoType HitInfoType { get; internal set; }
        public Point MousePoint { get; internal set; }
    }

    public class TreeListOptionsView
    {
        internal Action Changed;
        bool check, root = true, buttons = true;
        public bool ShowCheckBoxes { get => check; set { check = value; Changed?.Invoke(); } }
        public bool ShowRoot { get => root; set { root = value; Changed?.Invoke(); } }
        public bool ShowButtons { get => buttons; set { buttons = value; Changed?.Invoke(); } }
        public bool ShowColumns { get; set; } = true;
        public bool ShowIndicator { get; set; } = true;
        public bool ShowHorzLines { get; set; } = true;
        public bool ShowVertLines { get; set; } = true;
        public bool ShowFocusedFrame { get; set; } = true;
        public bool ShowSummaryFooter { get; set; }
        public bool AutoWidth { get; set; } = true;
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
    }
    public class TreeListOptionsBehavior
    {
        public bool Editable { get; set; } = true;
        public bool EnableFiltering { get; set; }
        public bool AllowIncrementalSearch { get; set; }
        public bool AutoNodeHeight { get; set; } = true;
        public bool AllowExpandOnDblClick { get; set; } = true;
        public bool ImmediateEditor { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool PopulateServiceColumns { get; set; }
        public bool AllowRecursiveNodeChecking { get; set; }
    }
    public class TreeListOptionsSelection { public bool InvertSelection { get; set; } public bool MultiSelect { get; set; } public bool EnableAppearanceFocusedCell { get; set; } = true; public bool EnableAppearanceFocusedRow { get; set; } = true; }
    public class TreeListOptionsMenu { public bool EnableColumnMenu { get; set; } = true; public bool EnableFooterMenu { get; set; } = true; }
    public class TreeListOptionsFind { public bool AllowIncrementalSearch { get; set; } public bool AllowFindPanel { get; set; } }
    public class TreeListAppearanceCollection : DevExpress.XtraGrid.Views.Base.ViewAppearances
    {
        public AppearanceObject FocusedNode => Item("FocusedNode");
        public AppearanceObject TreeLine => Item("TreeLine");
    }

    public class TreeList : UserControl, ISupportInitialize
    {
        internal readonly TreeView View;
        object dataSource;
        string dataMember = "";
        TreeListNode focused;
        bool loading, syncing;
        int nextId;
        object stateImages, selectImages;

        public TreeList()
        {
            View = new TreeView { Dock = DockStyle.Fill, HideSelection = false, BorderStyle = BorderStyle.None, FullRowSelect = true };
            Controls.Add(View);
            Size = new Size(200, 200);
            Columns = new TreeListColumnCollection(this);
            Nodes = new TreeListNodes(this, null);
            OptionsView.Changed = ApplyOptions;
            View.AfterSelect += (s, e) => { if (!syncing && (e.Node == null || e.Node.Tag is TreeListNode)) SetFocused(e.Node?.Tag as TreeListNode, false); };   // the blank line under HasChildren is no node
            View.BeforeExpand += (s, e) => { var a = new BeforeExpandEventArgs(e.Node.Tag as TreeListNode); BeforeExpand?.Invoke(this, a); e.Cancel = !a.CanExpand; };
            View.AfterExpand += (s, e) => AfterExpand?.Invoke(this, new NodeEventArgs(e.Node.Tag as TreeListNode));
            View.BeforeCollapse += (s, e) => { var a = new BeforeCollapseEventArgs(e.Node.Tag as TreeListNode); BeforeCollapse?.Invoke(this, a); e.Cancel = !a.CanCollapse; };
            View.AfterCollapse += (s, e) => AfterCollapse?.Invoke(this, new NodeEventArgs(e.Node.Tag as TreeListNode));
            View.BeforeCheck += (s, e) =>
            {
                if (syncing) return;
                var n = (TreeListNode)e.Node.Tag;
                var a = new CheckNodeEventArgs(n, n.CheckState, e.Node.Checked ? CheckState.Unchecked : CheckState.Checked);
                BeforeCheckNode?.Invoke(this, a); e.Cancel = !a.CanCheck;
            };
            View.AfterCheck += (s, e) => { if (!syncing) AfterCheckNode?.Invoke(this, new NodeEventArgs((TreeListNode)e.Node.Tag)); };
            View.Click += (s, e) => OnClick(e);
            View.DoubleClick += (s, e) => OnDoubleClick(e);
            // As the real control, a press on a node (not on its expand button) focuses it before Click.
            View.MouseDown += (s, e) => { var n = View.GetNodeAt(e.Location); if (n != null && (e.Button == MouseButtons.Right || e.Button == MouseButtons.Left && View.HitTest(e.Location).Location != TreeViewHitTestLocations.PlusMinus)) View.SelectedNode = n; OnMouseDown(e); };
            View.MouseUp += (s, e) => OnMouseUp(e);
            View.MouseMove += (s, e) => OnMouseMove(e);
            View.MouseHover += (s, e) => OnMouseHover(e);
            View.MouseEnter += (s, e) => OnMouseEnter(e);
            View.MouseLeave += (s, e) => OnMouseLeave(e);
            View.KeyDown += (s, e) => OnKeyDown(e);
            View.KeyUp += (s, e) => OnKeyUp(e);
            View.KeyPress += (s, e) => OnKeyPress(e);
        }

        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; }
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsMenu OptionsMenu { get; } = new TreeListOptionsMenu();
        public TreeListOptionsFind OptionsFind { get; } = new TreeListOptionsFind();
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        public LineStyle TreeLineStyle { get => View.ShowLines ? LineStyle.Percent50 : LineStyle.None; set => View.ShowLines = value != LineStyle.None; }
        string keyField = "ID", parentField = "ParentID";
        bool autoColumns;
        /// <summary>Key and parent fields of bound rows; set after DataSource, the nodes (and the columns made from the data) are built again.</summary>
        public string KeyFieldName { get => keyField; set { if (keyField == value) return; keyField = value; Rebind(); } }
        public string ParentFieldName { get => parentField; set { if (parentField == value) return; parentField = value; Rebind(); } }
        void Rebind()
        {
            if (dataSource == null) return;
            if (autoColumns) Columns.Clear();
            RefreshDataSource();
        }
        public object RootValue { get; set; } = 0;
        public string PreviewFieldName { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel(null);
        public List<object> RepositoryItems { get; } = new List<object>();
        public TreeListNodesIterator NodesIterator => new TreeListNodesIterator(this);
        public TreeListColumn FocusedColumn { get; set; }
        public int RowHeight { get => View.ItemHeight; set { if (value > 0) View.ItemHeight = value; } }
        public int AllNodesCount => NodesIterator.All().Count();

        public object StateImageList { get => stateImages; set { stateImages = value; ApplyImages(); } }
        public object SelectImageList { get => selectImages; set { selectImages = value; ApplyImages(); } }
        void ApplyImages()
        {
            View.ImageList = ToImageList(stateImages ?? selectImages);
            foreach (var n in NodesIterator.All()) n.ApplyImage();
        }
        static ImageList ToImageList(object o)
        {
            if (o == null || o is ImageList) return (ImageList)o;
            var il = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
            if ((o.GetType().GetProperty("Images")?.GetValue(o) ?? o) is IEnumerable imgs)
                foreach (var i in imgs) if (i is Image img) { if (il.Images.Count == 0) il.ImageSize = new Size(Math.Min(256, img.Width), Math.Min(256, img.Height)); il.Images.Add(img); }
            return il;
        }
        internal bool HasSelectImages => selectImages != null;

        void ApplyOptions()
        {
            View.CheckBoxes = OptionsView.ShowCheckBoxes;
            View.ShowRootLines = OptionsView.ShowRoot;
            View.ShowPlusMinus = OptionsView.ShowButtons;
        }

        // ---- data ----
        [DefaultValue(null)]
        public object DataSource { get => dataSource; set { dataSource = value; RefreshDataSource(); } }
        public string DataMember { get => dataMember; set { dataMember = value ?? ""; RefreshDataSource(); } }

        /// <summary>Builds the nodes from the bound rows: a row whose parent key is found goes under that node, else at the root.</summary>
        public void RefreshDataSource()
        {
            ClearNodes();
            if (dataSource == null) return;
            var list = ListBindingHelper.GetList(dataSource, dataMember) as IList;
            var props = ListBindingHelper.GetListItemProperties(list);
            if (list == null) return;
            if (Columns.Count == 0 && (autoColumns = true))
                foreach (PropertyDescriptor p in props)
                    if (p.Name != KeyFieldName && p.Name != ParentFieldName || OptionsBehavior.PopulateServiceColumns)
                        Columns.Add(new TreeListColumn { FieldName = p.Name, Caption = p.DisplayName, Name = "col" + p.Name, Visible = true });
            var key = props.Find(KeyFieldName ?? "", true); var parent = props.Find(ParentFieldName ?? "", true);
            var byKey = new Dictionary<string, TreeListNode>();
            var pending = new List<Tuple<TreeListNode, object>>();
            BeginUnboundLoad();
            foreach (var item in list)
            {
                var n = new TreeListNode(this, nextId++) { Row = item };
                n.UpdateText();
                Nodes.AddNode(n);
                if (key != null) { var k = Convert.ToString(key.GetValue(item)); if (!byKey.ContainsKey(k)) byKey[k] = n; }
                if (key != null && parent != null) pending.Add(Tuple.Create(n, parent.GetValue(item)));
            }
            foreach (var t in pending)
                if (t.Item2 != null && !(t.Item2 is DBNull) && byKey.TryGetValue(Convert.ToString(t.Item2), out var p) && p != t.Item1 && !IsUnder(p, t.Item1))
                { Nodes.RemoveNode(t.Item1); p.Nodes.AddNode(t.Item1); }
            EndUnboundLoad();
        }
        static bool IsUnder(TreeListNode n, TreeListNode ancestor) { for (var x = n; x != null; x = x.ParentNode) if (x == ancestor) return true; return false; }

        internal int ColumnIndex(string field)
        {
            var c = Columns[field];
            return c == null ? -1 : Columns.IndexOf(c);
        }
        internal void ColumnsChanged() { foreach (var n in NodesIterator.All()) n.UpdateText(); }

        // ---- nodes ----
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode)
        {
            var n = new TreeListNode(this, nextId++);
            n.SetData(nodeData);
            (parentNode?.Nodes ?? Nodes).AddNode(n);
            if (focused == null && !loading) SetFocused(n, true);
            return n;
        }
        public TreeListNode AppendNode(object nodeData, int parentNodeId) => AppendNode(nodeData, FindNodeByID(parentNodeId));
        public TreeListNode AppendNode(object nodeData, int parentNodeId, int imageIndex, int selectImageIndex, int stateImageIndex)
        {
            var n = AppendNode(nodeData, parentNodeId);
            n.ImageIndex = imageIndex; n.SelectImageIndex = selectImageIndex; n.StateImageIndex = stateImageIndex;
            return n;
        }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, object tag) { var n = AppendNode(nodeData, parentNode); n.Tag = tag; return n; }
        public void DeleteNode(TreeListNode node)
        {
            if (node == null) return;
            bool wasFocused = focused != null && IsUnder(focused, node);
            var owner = node.ParentNode?.Nodes ?? Nodes;
            int i = owner.IndexOf(node);
            owner.RemoveNode(node);
            if (wasFocused) SetFocused(owner.Count > 0 ? owner[Math.Min(i, owner.Count - 1)] : node.ParentNode, true);
        }
        public void ClearNodes() { Nodes.ClearNodes(); var old = focused; focused = null; if (old != null) FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, null)); }
        public void BeginUnboundLoad() { loading = true; View.BeginUpdate(); }
        public void EndUnboundLoad() { loading = false; View.EndUpdate(); if (focused == null && Nodes.Count > 0) SetFocused(Nodes.FirstVisible(), true); }
        public void BeginUpdate() => View.BeginUpdate();
        public void EndUpdate() => View.EndUpdate();
        public void BeginInit() { }
        public void EndInit() { ApplyOptions(); ColumnsChanged(); }
        /// <summary>Expands every node; one whose children aren't loaded yet (HasChildren only) stays closed, showing its button.</summary>
        public void ExpandAll()
        {
            View.BeginUpdate();
            View.ExpandAll();
            foreach (var n in NodesIterator.All()) if (n.Nodes.Count == 0 && n.HasChildren) n.TreeNode.Collapse();
            View.EndUpdate();
        }
        public void CollapseAll() => View.CollapseAll();
        public void PopulateColumns() { Columns.Clear(); RefreshDataSource(); }
        public void ForceInitialize() { }
        public TreeListNode FindNodeByID(int id) => NodesIterator.All().FirstOrDefault(n => n.Id == id);
        public TreeListNode FindNodeByKeyID(object key) => NodesIterator.All().FirstOrDefault(n => Equals(Convert.ToString(n.GetValue(KeyFieldName)), Convert.ToString(key)));
        public TreeListNode FindNodeByFieldValue(string field, object value) => NodesIterator.All().FirstOrDefault(n => Equals(Convert.ToString(n.GetValue(field)), Convert.ToString(value)));
        public TreeListNode GetNodeByVisibleIndex(int i) => NodesIterator.All().Where(n => n.IsShown).ElementAtOrDefault(i);
        public int GetVisibleIndexByNode(TreeListNode n) => NodesIterator.All().Where(x => x.IsShown).ToList().IndexOf(n);
        public TreeListNode[] Selection => focused == null ? new TreeListNode[0] : new[] { focused };
        public object GetDataRecordByNode(TreeListNode n) => n?.Row;

        // ---- focus ----
        public TreeListNode FocusedNode { get => focused; set => SetFocused(value, true); }
        public void SetFocusedNode(TreeListNode node) => SetFocused(node, true);
        void SetFocused(TreeListNode node, bool select)
        {
            if (select && node?.TreeNode != null && View.SelectedNode != node.TreeNode)
            {
                syncing = true;
                try { View.SelectedNode = node.TreeNode; } finally { syncing = false; }
            }
            if (node == focused) return;
            var old = focused; focused = node;
            FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, node));
        }

        public TreeListHitInfo CalcHitInfo(Point p)
        {
            var h = View.HitTest(p);
            var hi = new TreeListHitInfo { MousePoint = p, Node = h.Node?.Tag as TreeListNode, Column = Columns.Visible().FirstOrDefault() };
            switch (h.Location)
            {
                case TreeViewHitTestLocations.Label: case TreeViewHitTestLocations.RightOfLabel: hi.HitInfoType = HitInfoType.Cell; break;
                case TreeViewHitTestLocations.PlusMinus: hi.HitInfoType = HitInfoType.Button; break;
                case TreeViewHitTestLocations.Image: hi.HitInfoType = HitInfoType.StateImage; break;
                case TreeViewHitTestLocations.StateImage: hi.HitInfoType = HitInfoType.NodeCheckBox; break;
                default: hi.HitInfoType = h.Node != null ? HitInfoType.Row : HitInfoType.Empty; break;
            }
            return hi;
        }

        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public event NodeEventHandler AfterExpand, AfterCollapse, AfterCheckNode;
        public event BeforeExpandEventHandler BeforeExpand;
        public event BeforeCollapseEventHandler BeforeCollapse;
        public event CheckNodeEventHandler BeforeCheckNode;

        internal void SyncCheck(TreeNode tn, bool value) { syncing = true; try { tn.Checked = value; } finally { syncing = false; } }
    }

    public class TreeListNodesIterator
    {
        readonly TreeList tree;
        internal TreeListNodesIterator(TreeList t) { tree = t; }
        internal IEnumerable<TreeListNode> All() => All(tree.Nodes);
        static IEnumerable<TreeListNode> All(TreeListNodes nodes) { foreach (TreeListNode n in nodes.ToList()) { yield return n; foreach (var c in All(n.Nodes)) yield return c; } }
        /// <summary>Runs the operation on every node, top down (children unless it declines).</summary>
        public void DoOperation(TreeListOperation op) => DoLocalOperation(op, tree.Nodes);
        public void DoLocalOperation(TreeListOperation op, TreeListNodes nodes)
        {
            foreach (TreeListNode n in nodes.ToList())
            {
                if (!op.CanContinueIteration(n)) return;
                op.Execute(n);
                if (op.NeedsVisitChildren(n)) DoLocalOperation(op, n.Nodes);
            }
            op.FinalizeOperation();
        }
        public void DoOperation(Action<TreeListNode> action) { foreach (var n in All()) action(n); }
    }
}

namespace DevExpress.XtraTreeList.Nodes.Operations
{
    public abstract class TreeListOperation
    {
        public abstract void Execute(TreeListNode node);
        public virtual bool NeedsVisitChildren(TreeListNode node) => true;
        public virtual bool CanContinueIteration(TreeListNode node) => true;
        public virtual void FinalizeOperation() { }
    }
    public class TreeListOperationAccumulateNodes : TreeListOperation
    {
        public List<TreeListNode> Nodes { get; } = new List<TreeListNode>();
        public override void Execute(TreeListNode node) => Nodes.Add(node);
    }
}

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNodes : IEnumerable<TreeListNode>
    {
        readonly List<TreeListNode> list = new List<TreeListNode>();
        readonly TreeList tree;
        readonly TreeListNode owner;
        internal TreeListNodes(TreeList t, TreeListNode o) { tree = t; owner = o; }
        public int Count => list.Count;
        public TreeListNode this[int i] => list[i];
        public TreeListNode FirstNode => list.FirstOrDefault();
        public TreeListNode LastNode => list.LastOrDefault();
        public TreeListNode ParentNode => owner;
        public TreeList TreeList => tree;
        public int IndexOf(TreeListNode n) => list.IndexOf(n);
        public TreeListNode Add(object nodeData) => tree.AppendNode(nodeData, owner);
        public void Remove(TreeListNode n) => tree.DeleteNode(n);
        public void Clear() { foreach (var n in list.ToList()) tree.DeleteNode(n); }
        internal TreeListNode FirstVisible() => list.FirstOrDefault(n => n.Visible);
        internal List<TreeListNode> ToList() => new List<TreeListNode>(list);
        TreeNodeCollection Shown => owner == null ? tree.View.Nodes : owner.TreeNode.Nodes;

        internal void AddNode(TreeListNode n)
        {
            n.Parent = owner; list.Add(n);
            owner?.SyncPlaceholder();
            if (n.Visible) Shown.Add(n.TreeNode);
        }
        internal void RemoveNode(TreeListNode n) { list.Remove(n); n.TreeNode.Remove(); n.Parent = null; owner?.SyncPlaceholder(); }
        internal void ClearNodes() { list.Clear(); Shown.Clear(); owner?.SyncPlaceholder(); }
        /// <summary>Shows again the visible nodes, in order (after a node's Visible changed).</summary>
        internal void Reshow()
        {
            var sel = tree.View.SelectedNode;
            Shown.Clear();
            foreach (var n in list) if (n.Visible) Shown.Add(n.TreeNode);
            owner?.SyncPlaceholder();
            if (sel != null && sel.TreeView != null) tree.View.SelectedNode = sel;
        }
        public IEnumerator<TreeListNode> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class TreeListNode
    {
        readonly TreeList tree;
        readonly Dictionary<int, object> values = new Dictionary<int, object>();
        internal readonly TreeNode TreeNode;
        internal object Row;
        internal TreeListNode Parent;
        bool visible = true;
        int stateImage = -1, image = -1, selectImage = -1;

        internal TreeListNode(TreeList t, int id)
        {
            tree = t; Id = id;
            TreeNode = new TreeNode { Tag = this };
            Nodes = new TreeListNodes(t, this);
        }
        public int Id { get; }
        public TreeList TreeList => tree;
        public TreeListNodes Nodes { get; }
        public TreeListNode ParentNode => Parent;
        public TreeListNode RootNode { get { var n = this; while (n.Parent != null) n = n.Parent; return n; } }
        public int Level => Parent == null ? 0 : Parent.Level + 1;
        bool childrenFlag;
        TreeNode placeholder;
        /// <summary>True when the node has children; set True, it shows an expand button before its children are loaded.</summary>
        public bool HasChildren { get => Nodes.Count > 0 || childrenFlag; set { childrenFlag = value; SyncPlaceholder(); } }
        internal void SyncPlaceholder()
        {
            bool want = childrenFlag && Nodes.Count == 0;
            if (want && (placeholder == null || placeholder.TreeView == null)) { placeholder = new TreeNode(""); TreeNode.Nodes.Add(placeholder); }
            else if (!want && placeholder != null) { placeholder.Remove(); placeholder = null; }
        }
        public object Tag { get; set; }
        public bool Focused => tree.FocusedNode == this;
        public bool Selected { get => Focused; set { if (value) tree.FocusedNode = this; } }
        public bool Expanded { get => TreeNode.IsExpanded; set { if (value) TreeNode.Expand(); else TreeNode.Collapse(); } }
        public bool Checked { get => TreeNode.Checked; set => tree.SyncCheck(TreeNode, value); }
        public CheckState CheckState { get => Checked ? CheckState.Checked : CheckState.Unchecked; set => Checked = value != CheckState.Unchecked; }
        public bool Visible
        {
            get => visible;
            set { if (visible == value) return; visible = value; (Parent?.Nodes ?? tree.Nodes).Reshow(); }
        }
        internal bool IsShown => visible && (Parent == null || Parent.IsShown && Parent.Expanded);
        public int StateImageIndex { get => stateImage; set { stateImage = value; ApplyImage(); } }
        public int ImageIndex { get => image; set { image = value; ApplyImage(); } }
        public int SelectImageIndex { get => selectImage; set { selectImage = value; ApplyImage(); } }
        internal void ApplyImage()
        {
            int i = stateImage >= 0 ? stateImage : image;
            TreeNode.ImageIndex = i;
            TreeNode.SelectedImageIndex = tree.HasSelectImages && selectImage >= 0 ? selectImage : i;
        }
        public TreeListNode PrevNode { get { var s = Parent?.Nodes ?? tree.Nodes; int i = s.IndexOf(this); return i > 0 ? s[i - 1] : null; } }
        public TreeListNode NextNode { get { var s = Parent?.Nodes ?? tree.Nodes; int i = s.IndexOf(this); return i >= 0 && i < s.Count - 1 ? s[i + 1] : null; } }
        public int Index => (Parent?.Nodes ?? tree.Nodes).IndexOf(this);

        internal void SetData(object data)
        {
            if (data is object[] arr) for (int i = 0; i < arr.Length; i++) values[i] = arr[i];
            else if (data is DataRow row) { Row = row; }
            else if (data != null) values[0] = data;
            UpdateText();
        }

        /// <summary>The value in column <paramref name="column"/> (index, field name or TreeListColumn).</summary>
        public object this[object column] { get => GetValue(column); set => SetValue(column, value); }
        public object GetValue(object column)
        {
            int i = ColIndex(column, out string field);
            if (i >= 0 && values.TryGetValue(i, out var v)) return v;
            if (Row != null && field != null)
            {
                if (Row is DataRowView drv) return drv.Row.Table.Columns.Contains(field) ? drv[field] : null;
                if (Row is DataRow dr) return dr.Table.Columns.Contains(field) ? dr[field] : null;
                return TypeDescriptor.GetProperties(Row).Find(field, true)?.GetValue(Row);
            }
            return null;
        }
        public void SetValue(object column, object value)
        {
            int i = ColIndex(column, out string field);
            if (Row is DataRowView drv && field != null && drv.Row.Table.Columns.Contains(field)) drv.Row[field] = value ?? DBNull.Value;
            else if (i >= 0) values[i] = value;
            UpdateText();
        }
        public string GetDisplayText(object column)
        {
            var v = GetValue(column);
            int i = ColIndex(column, out _);
            var c = i >= 0 && i < tree.Columns.Count ? tree.Columns[i] : null;
            if (v == null || v is DBNull) return "";
            return c != null && !c.Format.IsEmpty ? c.Format.GetDisplayText(v) : Convert.ToString(v);
        }
        int ColIndex(object column, out string field)
        {
            field = null;
            if (column is TreeListColumn c) { field = c.FieldName; return tree.Columns.IndexOf(c); }
            if (column is string s) { field = s; return tree.ColumnIndex(s); }
            if (column == null) return -1;
            int i = Convert.ToInt32(column);
            if (i >= 0 && i < tree.Columns.Count) field = tree.Columns[i].FieldName;
            return i;
        }
        internal void UpdateText()
        {
            var cols = tree.Columns.Visible().ToList();
            TreeNode.Text = cols.Count == 0 ? GetDisplayText(0) : string.Join("  ", cols.Select(c => GetDisplayText(c)).Where(s => s.Length > 0));
        }

        public void ExpandAll() => TreeNode.ExpandAll();
        public void CollapseAll() => TreeNode.Collapse(false);
        public bool HasAsParent(TreeListNode n) { for (var x = Parent; x != null; x = x.Parent) if (x == n) return true; return false; }
        public override string ToString() => TreeNode.Text;
    }
}

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListOptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool FixedWidth { get; set; }
        public bool ShowInCustomizationForm { get; set; } = true;
    }

    public class TreeListColumn : Component
    {
        internal TreeList tree;
        string field = "", caption; bool visible; int visibleIndex = -1;
        public string Name { get; set; } = "";
        public string FieldName { get => field; set { field = value ?? ""; tree?.ColumnsChanged(); } }
        public string Caption { get => caption ?? field; set => caption = value; }
        public bool Visible { get => visible; set { visible = value; if (value && visibleIndex < 0) visibleIndex = 0; if (!value) visibleIndex = -1; tree?.ColumnsChanged(); } }
        public int VisibleIndex { get => visibleIndex; set { visibleIndex = value; visible = value >= 0; tree?.ColumnsChanged(); } }
        public int Width { get; set; } = 75;
        public int MinWidth { get; set; } = 20;
        public int AbsoluteIndex => tree?.Columns.IndexOf(this) ?? -1;
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public FormatInfo Format { get; } = new FormatInfo();
        public DevExpress.XtraEditors.Repository.RepositoryItem ColumnEdit { get; set; }
        public DevExpress.Data.ColumnSortOrder SortOrder { get; set; }
        public int SortIndex { get; set; } = -1;
        public Type ColumnType { get; set; } = typeof(object);
        public object Tag { get; set; }
        public TreeList TreeList => tree;
        public void BestFit() { }
        public override string ToString() => Caption;
    }

    public class TreeListColumnCollection : CollectionBase, IEnumerable<TreeListColumn>
    {
        readonly TreeList tree;
        internal TreeListColumnCollection(TreeList t) { tree = t; }
        public TreeListColumn this[int i] => (TreeListColumn)List[i];
        public TreeListColumn this[string fieldName] => this.FirstOrDefault(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) ?? this.FirstOrDefault(c => c.Name == fieldName);
        public TreeListColumn ColumnByFieldName(string f) => this[f];
        public TreeListColumn ColumnByName(string n) => this.FirstOrDefault(c => c.Name == n);
        public int Add(TreeListColumn c) => List.Add(c);
        public TreeListColumn Add() { var c = new TreeListColumn(); Add(c); return c; }
        public TreeListColumn AddField(string field) { var c = new TreeListColumn { FieldName = field }; Add(c); return c; }
        public TreeListColumn AddVisible(string field) { var c = AddField(field); c.Visible = true; return c; }
        public void AddRange(TreeListColumn[] cols) { foreach (var c in cols) Add(c); }
        public bool Contains(TreeListColumn c) => c != null && List.Contains(c);
        public int IndexOf(TreeListColumn c) => List.IndexOf(c);
        public void Remove(TreeListColumn c) { if (Contains(c)) List.Remove(c); }
        internal IEnumerable<TreeListColumn> Visible() => this.Where(c => c.Visible).OrderBy(c => c.VisibleIndex);
        protected override void OnInsertComplete(int index, object value) { ((TreeListColumn)value).tree = tree; tree.ColumnsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { ((TreeListColumn)value).tree = null; tree.ColumnsChanged(); }
        protected override void OnClearComplete() => tree.ColumnsChanged();
        public new IEnumerator<TreeListColumn> GetEnumerator() { foreach (TreeListColumn c in List) yield return c; }
    }
}

namespace DevExpress.XtraTreeList.Menu
{
    /// <summary>A tree list's popup menu.</summary>
    public class TreeListMenu : DevExpress.Utils.Menu.DXPopupMenu
    {
        public TreeListMenu(DevExpress.XtraTreeList.TreeList tree) { TreeList = tree; }
        public DevExpress.XtraTreeList.TreeList TreeList { get; }
    }
}
