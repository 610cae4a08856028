// Stand-in for the host's control-to-row binders (SyreRa.EDGE.ControlRowBinder and its drop-down, check-box panel and
// radio panel kinds): a control shows one column of the rows it is given, and the user's edits are written back to them.
// An edit with no row raises NoRowPresentForDataEntry when AllowNoRowDataEntry is set, then takes the row its handler added.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class ControlRowBinder : IControlRowBinder
	{
		private readonly EddFormatDefinition _edd;
		private DataRow[] _rows = new DataRow[0];
		private static readonly HashSet<Control> _displaying = new HashSet<Control>();

		public event IControlRowBinder.NoRowPresentForDataEntryEventHandler NoRowPresentForDataEntry;

		public ControlRowBinder(ref Control control, ref EddFormatDefinition edd, string tableName, string columnName)
			: this(control, edd, tableName, columnName)
		{
		}

		protected ControlRowBinder(Control control, EddFormatDefinition edd, string tableName, string columnName)
		{
			Control = control;
			_edd = edd;
			TableName = tableName;
			ColumnName = columnName;
			Hook(control);
		}

		public Control Control { get; }

		public string TableName { get; }

		public string ColumnName { get; }

		public bool AllowNoRowDataEntry { get; set; }

		public bool Enabled
		{
			get { return Control.Enabled; }
			set { Control.Enabled = value; }
		}

		public EddColumn EddColumn => _edd.Tables.Contains(TableName) ? _edd.Tables[TableName].Columns[ColumnName] as EddColumn : null;

		public DataRow GetRow()
		{
			return _rows.FirstOrDefault(r => r != null && r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached);
		}

		public void DisplayRows(ref DataRow[] rows)
		{
			_rows = rows ?? new DataRow[0];
			DataRow row = GetRow();
			Show(row == null || !row.Table.Columns.Contains(ColumnName) ? null : row[ColumnName]);
		}

		/// <summary>Forgets the rows; the control keeps what it shows.</summary>
		public void ClearRow()
		{
			_rows = new DataRow[0];
		}

		/// <summary>Forgets the rows and empties the control.</summary>
		public void Reset()
		{
			_rows = new DataRow[0];
			Show(null);
		}

		public void PopulateRow(ref DataRow row)
		{
			object value = ReadValue();
			row[ColumnName] = value == null || (value is string && (string)value == string.Empty) ? DBNull.Value : ConvertValue(row.Table.Columns[ColumnName], value);
		}

		private static object ConvertValue(DataColumn column, object value)
		{
			if (column.DataType == typeof(string))
				return value.ToString();
			if (column.DataType == typeof(DateTime) && value is string)
				return DateTime.Parse((string)value);
			return Convert.ChangeType(value, column.DataType);
		}

		private void Show(object value)
		{
			_displaying.Add(Control);
			try
			{
				WriteValue(value == DBNull.Value ? null : value);
			}
			finally
			{
				_displaying.Remove(Control);
			}
		}

		protected virtual void Hook(Control control)
		{
			control.TextChanged += ControlValueChanged;
		}

		/// <summary>Shows a value in the control (null shows nothing).</summary>
		protected virtual void WriteValue(object value)
		{
			if (value is DateTime && Control.GetType().GetProperty("Value") == null)
				Control.Text = ((DateTime)value).ToString("yyyy-MM-dd HH:mm");
			else if (Control.GetType().GetProperty("Value")?.PropertyType == typeof(object))
				Control.GetType().GetProperty("Value").SetValue(Control, value);
			else
				Control.Text = value == null ? string.Empty : value.ToString();
		}

		/// <summary>The control's value: its DateTime or Value when it has one, else its text.</summary>
		protected virtual object ReadValue()
		{
			if (string.IsNullOrEmpty(Control.Text))
				return null;
			var dateTime = Control.GetType().GetProperty("DateTime");
			if (dateTime != null && dateTime.PropertyType == typeof(DateTime))
				return dateTime.GetValue(Control);
			var value = Control.GetType().GetProperty("Value");
			if (value != null && value.PropertyType == typeof(object))
				return value.GetValue(Control);
			return Control.Text;
		}

		protected void ControlValueChanged(object sender, EventArgs e)
		{
			if (_displaying.Contains(Control))
				return;
			DataRow[] rows = _rows.Where(r => r != null && r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached).ToArray();
			if (rows.Length > 0)
			{
				for (int i = 0; i < rows.Length; i++)
					PopulateRow(ref rows[i]);
			}
			else if (AllowNoRowDataEntry && NoRowPresentForDataEntry != null)
			{
				IControlRowBinder sender2 = this;
				int count = _edd.Tables[TableName].Rows.Count;
				NoRowPresentForDataEntry(ref sender2, Convert.ToString(ReadValue()));
				_rows = _edd.Tables[TableName].Rows.Cast<DataRow>().Skip(count).Where(Meets).Take(1).ToArray();
			}
		}
	}

	public partial class ControlRowBinderDropDown : ControlRowBinder
	{
		public ControlRowBinderDropDown(ref UltraComboEditor control, ref EddFormatDefinition edd, string tableName, string columnName)
			: base(control, edd, tableName, columnName)
		{
			EddColumn column = EddColumn;
			if (control != null && control.DataSource == null && control.Items.Count == 0 && column?.Lookup != null)
			{
				foreach (DataRowView row in column.Lookup)
					control.Items.Add(row[column.Lookup.Sort], row[column.Lookup.Sort].ToString());
			}
		}
	}

	public partial class ControlRowBinderCheckBoxPanel : ControlRowBinder
	{
		public ControlRowBinderCheckBoxPanel(ref Control control, ref EddFormatDefinition edd, string tableName, string columnName)
			: base(ref control, ref edd, tableName, columnName)
		{
		}

		protected override void Hook(Control control)
		{
			foreach (CheckBox box in control.Controls.OfType<CheckBox>())
				box.CheckedChanged += ControlValueChanged;
		}

		/// <summary>The value is the ticked boxes' texts joined by commas.</summary>
		protected override void WriteValue(object value)
		{
			List<string> ticked = value == null ? new List<string>() : value.ToString().Split(',').Select(s => s.Trim()).ToList();
			foreach (CheckBox box in Control.Controls.OfType<CheckBox>())
				box.Checked = ticked.Contains(Convert.ToString(box.Tag));
		}

		protected override object ReadValue()
		{
			string value = string.Join(",", Control.Controls.OfType<CheckBox>().Where(b => b.Checked).Select(b => Convert.ToString(b.Tag)));
			return value.Length == 0 ? null : value;
		}
	}

	public partial class ControlRowBinderRadioPanel : ControlRowBinder
	{
		public ControlRowBinderRadioPanel(ref Control control, ref EddFormatDefinition edd, string tableName, string columnName)
			: base(ref control, ref edd, tableName, columnName)
		{
		}

		protected override void Hook(Control control)
		{
			foreach (RadioButton button in control.Controls.OfType<RadioButton>())
				button.CheckedChanged += (s, e) => { if (((RadioButton)s).Checked) ControlValueChanged(s, e); };
		}

		protected override void WriteValue(object value)
		{
			foreach (RadioButton button in Control.Controls.OfType<RadioButton>())
				button.Checked = value != null && Convert.ToString(button.Tag) == value.ToString();
		}

		protected override object ReadValue()
		{
			return Control.Controls.OfType<RadioButton>().Where(b => b.Checked).Select(b => (object)Convert.ToString(b.Tag)).FirstOrDefault();
		}
	}
}
