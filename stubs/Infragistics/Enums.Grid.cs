// Stand-in for the enums, event arguments and delegates of the Infragistics grid (Infragistics.Win.UltraWinGrid).
using System;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinGrid
{
	// Ordered from least to most restrictive: a cell takes the most restrictive of its row, column and own setting.
	public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
	public enum SortIndicator { None, Ascending, Descending, Disabled }
	public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
	public enum PerformAutoSizeType { None, VisibleRows, AllRowsInBand }
	public enum ColumnAutoSizeMode { Default, None, VisibleRows, SiblingRowsOnly, AllRowsInBand }
	public enum CellClickAction { Default, Edit, EditAndSelectText, RowSelect, CellSelect, ActivateOnly }
	public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
	public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
	public enum ScrollStyle { Default, Immediate, Deferred }
	public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }
	public enum GroupByBoxStyle { Full, Compact }
	public enum ColumnStyle { Default, Edit, EditButton, CheckBox, TriStateCheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateTime, Time, Integer, IntegerNonNegative, Double, DoubleNonNegative, Currency, URL, Image }
	public enum FilterLogicalOperator { And, Or }
	public enum FilterComparisionOperator { Equals, NotEquals, LessThan, LessThanOrEqualTo, GreaterThan, GreaterThanOrEqualTo, Like, NotLike, Match, DoesNotMatch, StartsWith, DoesNotStartWith, EndsWith, DoesNotEndWith, Contains, DoesNotContain }

	public partial class CellEventArgs : EventArgs
	{
		public CellEventArgs(UltraGridCell cell) { Cell = cell; }
		public UltraGridCell Cell { get; }
	}

	public delegate void CellEventHandler(object sender, CellEventArgs e);

	public partial class BeforeRowsDeletedEventArgs : CancelEventArgs
	{
		public BeforeRowsDeletedEventArgs(UltraGridRow[] rows, bool displayPromptMsg)
		{
			Rows = rows;
			DisplayPromptMsg = displayPromptMsg;
		}

		public UltraGridRow[] Rows { get; }
		public bool DisplayPromptMsg { get; set; }
	}

	public delegate void BeforeRowsDeletedEventHandler(object sender, BeforeRowsDeletedEventArgs e);
}
