// Stand-in for DevExpress.XtraEditors.GridLookUpEdit of the DevExpress WinForms suite: a lookup
// editor whose drop-down is a grid (Properties.View shown in a GridControl bound to DataSource);
// picking a row sets EditValue to its ValueMember field.
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItemGridLookUpEdit : RepositoryItemLookUpEditBase
    {
        GridView view;
        /// <summary>The grid that holds the view's rows (also while the drop-down is closed).</summary>
        internal readonly GridControl Grid = new GridControl();
        public RepositoryItemGridLookUpEdit() { View = new GridView(); }
        public override BaseEdit CreateEditor() => new GridLookUpEdit();
        public GridView View
        {
            get => view;
            set { view = value; if (value != null) { Grid.MainView = value; Grid.DataSource = DataSource; } }
        }
        public new object DataSource
        {
            get => base.DataSource;
            set { base.DataSource = value; Grid.DataSource = value; }
        }
        /// <summary>One view column per field of the data source.</summary>
        public void PopulateViewColumns() { Grid.DataSource = DataSource; view?.PopulateColumns(); }
        public bool ImmediatePopupForm { get; set; }
    }
}

namespace DevExpress.XtraEditors
{
    public class GridLookUpEdit : PopupBaseEdit
    {
        public GridLookUpEdit() { Box.ReadOnly = true; }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemGridLookUpEdit();
        public new RepositoryItemGridLookUpEdit Properties => (RepositoryItemGridLookUpEdit)PropertiesCore;
        protected override string DisplayTextFor(object value) => Properties.GetDisplayText(null, value);
        protected override object ParseText(string text) => EditValue;
        protected override bool ShowOkCancel => false;
        protected override Control CreatePopupContent()
        {
            var g = Properties.Grid;
            g.DoubleClick += (s, e) => ClosePopup();
            g.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) ClosePopup(); };
            return g;
        }
        protected override void BeforePopup(PopupContainerForm f)
        {
            var v = Properties.View;
            int i = Properties.FindIndexByValue(EditValue);
            if (v != null && i >= 0) v.FocusedRowHandle = i;
        }
        protected override object GetPopupValue()
        {
            var v = Properties.View;
            if (v == null || !v.IsValidRowHandle(v.FocusedRowHandle)) return EditValue;
            return v.GetRowCellValue(v.FocusedRowHandle, Properties.ValueMember);
        }
        public object GetSelectedDataRow() => Properties.GetDataSourceRowByKeyValue(EditValue);
        protected internal override void OnPropertiesChanged() { base.OnPropertiesChanged(); if (Box != null) UpdateDisplay(); }
    }
}
