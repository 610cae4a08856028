// Stand-in for the Infragistics grid column filters (Infragistics.Win.UltraWinGrid: ColumnFilter, FilterCondition); rows failing a filter are filtered out of view.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class ColumnFiltersCollection : IEnumerable<ColumnFilter>
	{
		private readonly Dictionary<UltraGridColumn, ColumnFilter> _filters = new Dictionary<UltraGridColumn, ColumnFilter>();
		internal ColumnFiltersCollection(UltraGridBand band) { Band = band; }

		public UltraGridBand Band { get; }
		public int Count => Band.Columns.Count;
		public ColumnFilter this[int index] => this[Band.Columns[index]];
		public ColumnFilter this[string key] => this[Band.Columns[key]];

		public ColumnFilter this[UltraGridColumn column]
		{
			get
			{
				ColumnFilter filter;
				if (!_filters.TryGetValue(column, out filter))
					_filters.Add(column, filter = new ColumnFilter(column));
				return filter;
			}
		}

		public void ClearAllFilters()
		{
			foreach (ColumnFilter filter in _filters.Values)
				filter.FilterConditions.Clear();
		}

		public IEnumerator<ColumnFilter> GetEnumerator() => Band.Columns.Select(c => this[c]).ToList().GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class ColumnFilter
	{
		private FilterLogicalOperator _logicalOperator;

		internal ColumnFilter(UltraGridColumn column)
		{
			Column = column;
			FilterConditions = new FilterConditionsCollection(this);
		}

		public UltraGridColumn Column { get; }
		public FilterConditionsCollection FilterConditions { get; }

		public FilterLogicalOperator LogicalOperator
		{
			get { return _logicalOperator; }
			set { _logicalOperator = value; Column.Band.Layout.Grid.InvalidateView(); }
		}

		public void ClearFilterConditions() => FilterConditions.Clear();

		internal bool Passes(UltraGridRow row)
		{
			if (FilterConditions.Count == 0)
				return true;
			UltraGridCell cell = row.Cells[Column];
			return _logicalOperator == FilterLogicalOperator.And
				? FilterConditions.All(c => c.MeetsCriteria(cell))
				: FilterConditions.Any(c => c.MeetsCriteria(cell));
		}

		/// <summary>The conditions as text, e.g. "Name Equals a Or Name Equals b"; empty when there are none.</summary>
		public override string ToString() => string.Join(" " + _logicalOperator + " ", FilterConditions.Select(c => Column.Key + " " + c.ComparisionOperator + " " + c.CompareValue));
	}

	public partial class FilterConditionsCollection : IEnumerable<FilterCondition>
	{
		private readonly List<FilterCondition> _conditions = new List<FilterCondition>();
		internal FilterConditionsCollection(ColumnFilter filter) { Filter = filter; }

		internal ColumnFilter Filter { get; }
		public int Count => _conditions.Count;
		public FilterCondition this[int index] => _conditions[index];

		public int Add(FilterCondition condition)
		{
			condition.Column = Filter.Column;
			_conditions.Add(condition);
			Changed();
			return _conditions.Count - 1;
		}

		public FilterCondition Add(FilterComparisionOperator comparisionOperator, object compareValue)
		{
			FilterCondition condition = new FilterCondition(comparisionOperator, compareValue);
			Add(condition);
			return condition;
		}

		public void Remove(FilterCondition condition) { _conditions.Remove(condition); Changed(); }
		public void Clear() { _conditions.Clear(); Changed(); }
		private void Changed() => Filter.Column.Band.Layout.Grid.InvalidateView();
		public IEnumerator<FilterCondition> GetEnumerator() => _conditions.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class FilterCondition
	{
		public FilterCondition(FilterComparisionOperator comparisionOperator, object compareValue)
		{
			ComparisionOperator = comparisionOperator;
			CompareValue = compareValue;
		}

		public FilterCondition(UltraGridColumn column, FilterComparisionOperator comparisionOperator, object compareValue)
			: this(comparisionOperator, compareValue)
		{
			Column = column;
		}

		public UltraGridColumn Column { get; internal set; }
		public FilterComparisionOperator ComparisionOperator { get; set; }
		public object CompareValue { get; set; }

		/// <summary>Compares the cell's value with CompareValue: as numbers or dates where both read as such, otherwise as text ignoring case.</summary>
		public bool MeetsCriteria(UltraGridCell cell)
		{
			object value = cell.Value;
			string text = value == null || value is DBNull ? "" : cell.Text;
			string compareText = CompareValue == null || CompareValue is DBNull ? "" : Convert.ToString(CompareValue, CultureInfo.CurrentCulture);
			switch (ComparisionOperator)
			{
				case FilterComparisionOperator.Equals: return CompareTo(value, text, compareText) == 0;
				case FilterComparisionOperator.NotEquals: return CompareTo(value, text, compareText) != 0;
				case FilterComparisionOperator.LessThan: return CompareTo(value, text, compareText) < 0;
				case FilterComparisionOperator.LessThanOrEqualTo: return CompareTo(value, text, compareText) <= 0;
				case FilterComparisionOperator.GreaterThan: return CompareTo(value, text, compareText) > 0;
				case FilterComparisionOperator.GreaterThanOrEqualTo: return CompareTo(value, text, compareText) >= 0;
				case FilterComparisionOperator.Like: return Like(text, compareText);
				case FilterComparisionOperator.NotLike: return !Like(text, compareText);
				case FilterComparisionOperator.Match: return Regex.IsMatch(text, compareText, RegexOptions.IgnoreCase);
				case FilterComparisionOperator.DoesNotMatch: return !Regex.IsMatch(text, compareText, RegexOptions.IgnoreCase);
				case FilterComparisionOperator.StartsWith: return text.StartsWith(compareText, StringComparison.CurrentCultureIgnoreCase);
				case FilterComparisionOperator.DoesNotStartWith: return !text.StartsWith(compareText, StringComparison.CurrentCultureIgnoreCase);
				case FilterComparisionOperator.EndsWith: return text.EndsWith(compareText, StringComparison.CurrentCultureIgnoreCase);
				case FilterComparisionOperator.DoesNotEndWith: return !text.EndsWith(compareText, StringComparison.CurrentCultureIgnoreCase);
				case FilterComparisionOperator.Contains: return text.IndexOf(compareText, StringComparison.CurrentCultureIgnoreCase) >= 0;
				case FilterComparisionOperator.DoesNotContain: return text.IndexOf(compareText, StringComparison.CurrentCultureIgnoreCase) < 0;
			}
			return true;
		}

		private int CompareTo(object value, string text, string compareText)
		{
			double a, b;
			DateTime d1, d2;
			if (!(value is string) && double.TryParse(text, out a) && double.TryParse(compareText, out b))
				return a.CompareTo(b);
			if (value is DateTime && DateTime.TryParse(text, out d1) && DateTime.TryParse(compareText, out d2))
				return d1.CompareTo(d2);
			return string.Compare(text, compareText, StringComparison.CurrentCultureIgnoreCase);
		}

		private static bool Like(string text, string pattern)
		{
			string regex = "^" + Regex.Escape(pattern).Replace("\\*", ".*").Replace("\\?", ".") + "$";
			return Regex.IsMatch(text, regex, RegexOptions.IgnoreCase | RegexOptions.Singleline);
		}
	}
}
