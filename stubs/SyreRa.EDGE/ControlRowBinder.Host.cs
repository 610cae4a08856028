// Stand-in for the host's control-to-row binders (SyreRa.EDGE.ControlRowBinder) as the well construction tab uses them:
// a binder shows the row of its table that meets its conditions (e.g. segment_type = SCREEN); a row created for a first
// entry takes the conditions and the values set for new rows; the binder is a user input field with a name.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace SyreRa.EDGE
{
	public partial interface IControlRowBinder : IUserInputField
	{
		bool Enabled { get; set; }

		bool IgnoreControlEvents { get; set; }

		void AddNewRowValue(string column, object value);
	}

	public partial class ControlRowBinder
	{
		private readonly List<KeyValuePair<string, object>> _conditions = new List<KeyValuePair<string, object>>();
		private readonly Dictionary<string, object> _newRowValues = new Dictionary<string, object>();

		public event UserInputFocusEventHandler UserInputFocus;

		public string Name { get; private set; }

		public bool IgnoreControlEvents { get; set; }

		public void SetName(string name) => Name = name;

		public void AddCondition(string column, object value) => _conditions.Add(new KeyValuePair<string, object>(column, value));

		/// <summary>A value every row created through this binder takes (e.g. the default unit).</summary>
		public void AddNewRowValue(string column, object value) => _newRowValues[column] = value;

		private bool Meets(DataRow row) => row != null && _conditions.All(c => row.Table.Columns.Contains(c.Key) && string.Equals(Convert.ToString(row[c.Key]), Convert.ToString(c.Value), StringComparison.OrdinalIgnoreCase));

		void IControlRowBinder.DisplayRows(ref DataRow[] rows)
		{
			DataRow[] meeting = (rows ?? new DataRow[0]).Where(Meets).ToArray();
			DisplayRows(ref meeting);
		}

		void IControlRowBinder.PopulateRow(ref DataRow row)
		{
			DataTable table = row.Table;
			foreach (KeyValuePair<string, object> condition in _conditions.Where(c => table.Columns.Contains(c.Key)))
				row[condition.Key] = condition.Value ?? DBNull.Value;
			foreach (KeyValuePair<string, object> value in _newRowValues.Where(v => table.Columns.Contains(v.Key)))
				if (row.IsNull(value.Key))
					row[value.Key] = value.Value ?? DBNull.Value;
			PopulateRow(ref row);
		}

		public void RaiseEvent_UserInputFocus(object sender, IUserInputField field)
		{
			Control.Focus();
			UserInputFocus?.Invoke(sender, field);
		}

		public static IControlRowBinder GetBinderForControl(List<IControlRowBinder> binders, Control control)
		{
			return binders.FirstOrDefault(b => b.Control == control);
		}
	}

	public partial class ControlRowBinderDropDown
	{
		/// <summary>Lists only the lookup values whose lookup row has the given value in the column.</summary>
		public void AddConditionDropDown(string column, object value)
		{
			UltraComboEditor combo = Control as UltraComboEditor;
			System.Data.DataView lookup = EddColumn?.Lookup;
			if (combo == null || lookup == null || !lookup.Table.Columns.Contains(column))
				return;
			combo.Items.Clear();
			foreach (DataRowView row in lookup.Cast<DataRowView>().Where(r => Convert.ToString(r[column]) == Convert.ToString(value)))
				combo.Items.Add(row[lookup.Sort], Convert.ToString(row[lookup.Sort]));
		}
	}
}
