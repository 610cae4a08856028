// Stand-in for the Infragistics value list sort order (Infragistics.Win.ValueListSortStyle).
namespace Infragistics.Win
{
	public enum ValueListSortStyle { None, Ascending, Descending }
}
