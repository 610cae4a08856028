// Stand-in for the Infragistics grid layout (Infragistics.Win.UltraWinGrid.UltraGridLayout): the layout's named value lists.
using System.Collections.Generic;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGridLayout
	{
		public ValueListsCollection ValueLists { get; } = new ValueListsCollection();
	}

	public partial class ValueListsCollection
	{
		private readonly Dictionary<string, ValueList> _lists = new Dictionary<string, ValueList>();

		public ValueList this[string key] => _lists[key];

		public ValueList Add(string key)
		{
			ValueList list = new ValueList();
			_lists.Add(key, list);
			return list;
		}
	}
}
