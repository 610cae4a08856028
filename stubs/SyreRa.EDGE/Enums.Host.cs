// Stand-in for the host's enumerations (SyreRa.EDGE.Enums): row selection and data display modes of its grids.
namespace SyreRa.EDGE
{
	public static partial class Enums
	{
		public enum RowSelectionMode
		{
			All,
			FilterWithResults,
			FilterSimply,
			SelectAll,
			SelectAllRows,
			SelectInvert,
			SelectNone
		}

		public enum DataDisplayMode
		{
			Normal,
			Transpose
		}
	}
}
