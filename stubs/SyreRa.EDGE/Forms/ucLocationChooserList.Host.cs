// Stand-in for the host's location chooser (SyreRa.EDGE.Forms.ucLocationChooserList) as the tabs see it: the selected
// locations and the selection-changed event the host passes on to the tabs.
using System;
using System.Data;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class ucLocationChooserList : IApplicationComponentLocationChooser
	{
		public event EventHandler SelectionChanged
		{
			add { _list.SelectedIndexChanged += value; }
			remove { _list.SelectedIndexChanged -= value; }
		}

		/// <summary>True when the tabs show only the selected locations.</summary>
		public bool FilterBySelection { get; set; }

		/// <summary>Selects the given location codes (the others are unselected).</summary>
		public void SelectLocations(params string[] locations)
		{
			_list.ClearSelected();
			foreach (string location in locations)
			{
				int index = _rows.FindIndex(r => r[_keyColumn].ToString() == location);
				if (index >= 0)
					_list.SetSelected(index, true);
			}
		}

		public void UpdateDataStatus(DataRow locationRow)
		{
			_list.Refresh();
		}
	}
}
