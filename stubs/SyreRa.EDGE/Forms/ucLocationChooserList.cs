// Stand-in for the host's location chooser (SyreRa.EDGE.Forms.ucLocationChooserList): a multi-select list of location rows.
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class ucLocationChooserList : UserControl
	{
		private readonly ListBox _list = new ListBox();
		private readonly List<DataRow> _rows = new List<DataRow>();
		private string _keyColumn;

		public ucLocationChooserList()
		{
			_list.Dock = DockStyle.Fill;
			_list.SelectionMode = SelectionMode.MultiExtended;
			Controls.Add(_list);
		}

		public void SetLocations(IEnumerable<DataRow> rows, string keyColumn)
		{
			_keyColumn = keyColumn;
			_rows.Clear();
			_rows.AddRange(rows);
			_list.Items.Clear();
			_list.Items.AddRange(_rows.Select(r => (object)r[keyColumn].ToString()).ToArray());
		}

		public List<DataRow> GetSelectedLocations()
		{
			return _list.SelectedIndices.Cast<int>().Select(i => _rows[i]).ToList();
		}

		public void SelectLocation(string location)
		{
			_list.ClearSelected();
			int index = _rows.FindIndex(r => r[_keyColumn].ToString() == location);
			if (index >= 0)
				_list.SetSelected(index, true);
		}
	}
}
