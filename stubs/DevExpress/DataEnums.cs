// Stand-in for DevExpress.Data (sort order, summary and unbound-column kinds) of the DevExpress
// WinForms suite: the values the grid columns and summaries of the code set.
namespace DevExpress.Data
{
    public enum ColumnSortOrder { None, Ascending, Descending }
    public enum SummaryItemType { Sum, Min, Max, Count, Average, Custom, None }
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }
}
