// Stand-in for the host's list of received sensor readings (SyreRa.EDGE.Controls.ucSensorDataImport): newest first, multi-select, imported ones marked.
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Controls
{
	public partial class ucSensorDataImport : UserControl
	{
		private readonly ListView _list = new ListView();

		public ucSensorDataImport()
		{
			_list.Name = "listEntries";
			_list.Dock = DockStyle.Fill;
			_list.View = View.Details;
			_list.FullRowSelect = true;
			_list.MultiSelect = true;
			_list.HideSelection = false;
			_list.Columns.Add("Time", 100);
			_list.Columns.Add("Sensor", 100);
			_list.Columns.Add("Values", 420);
			_list.Columns.Add("Imported", 90);
			Controls.Add(_list);
		}

		public void AddSensorDataEntry(ref SensorDataEntry sde)
		{
			ListViewItem item = new ListViewItem(new[] { sde.Time.ToLongTimeString(), sde.Sensor == null ? "" : sde.Sensor.Name, sde.ToString(), "" });
			item.Tag = sde;
			_list.Items.Insert(0, item);
		}

		public List<SensorDataEntry> GetSelectedSDEs()
		{
			return _list.SelectedItems.Cast<ListViewItem>().Select(i => (SensorDataEntry)i.Tag).ToList();
		}

		public void MarkAsImported(ref SensorDataEntry sde)
		{
			foreach (ListViewItem item in _list.Items)
			{
				if (item.Tag == sde)
				{
					item.SubItems[3].Text = "Yes";
					item.ForeColor = Color.Gray;
				}
			}
		}
	}
}
