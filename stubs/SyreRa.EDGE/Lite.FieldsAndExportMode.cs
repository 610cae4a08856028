// Stand-in for the host's EDGE Lite export (SyreRa.EDGE.LiteFormField, LiteFormFieldGroup, Forms.LiteExportMode): the
// fields of a Lite form group (an EDD table column with its value, its lookup and its primary-key values) and the
// dialog that asks how a tab's locations and samples are split into Lite forms.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class LiteFormFieldGroup
	{
		private readonly List<LiteFormField> _fields = new List<LiteFormField>();

		public List<LiteFormField> GetFields()
		{
			return _fields;
		}
	}

	public partial class LiteFormField
	{
		private const string DummyPrefix = "EDGE_LITE_";
		private readonly List<LiteFormField> _sources = new List<LiteFormField>();
		private object _value;

		public LiteFormField(LiteFormFieldGroup group, string name, string label, int order, string table, string column, string type, string length, string lookupTable, string lookupColumn)
		{
			Group = group;
			Name = name;
			Label = label;
			Order = order;
			Table = table;
			Column = column;
			Type = type;
			Length = length;
			LookupTable = lookupTable;
			LookupColumn = lookupColumn;
			group.GetFields().Add(this);
		}

		public LiteFormFieldGroup Group { get; }
		public string Name { get; }
		public string Label { get; }
		public int Order { get; }
		public string Table { get; }
		public string Column { get; }
		public string Type { get; }
		public string Length { get; }
		public string LookupTable { get; }
		public string LookupColumn { get; }
		public bool IsPrivate { get; set; }
		public bool IsRequired { get; set; }
		public bool IsLocked { get; set; }
		public DataRow ExportedRow { get; set; }
		public Dictionary<string, object> PrimaryValues { get; } = new Dictionary<string, object>();
		public List<LiteFormField> SourceFields => _sources;

		public static string GetTypeName(DataColumn column)
		{
			return column == null ? "string" : column.DataType == typeof(DateTime) ? "datetime" : column.DataType == typeof(string) ? "string" : "number";
		}

		/// <summary>The reference table and key column of the column's lookup (unchanged without a lookup).</summary>
		public static void DetermineLookup(DataColumn column, ref string lookupTable, ref string lookupColumn)
		{
			DataView lookup = (column as EddColumn)?.Lookup;
			if (lookup == null)
				return;
			lookupTable = lookup.Table.TableName;
			lookupColumn = lookup.Sort;
		}

		/// <summary>A new placeholder key for a row that does not exist yet.</summary>
		public static string GetDummyPrimaryValue()
		{
			return DummyPrefix + Guid.NewGuid().ToString("N");
		}

		public static LiteFormField FindFieldForTableColumn(List<LiteFormField> fields, string table, string column)
		{
			return fields.FirstOrDefault(f => f.Table == table && f.Column == column);
		}

		public void AddSourceField(LiteFormField field)
		{
			if (field != null)
				_sources.Add(field);
		}

		public bool HasValue()
		{
			return _value != null && _value != DBNull.Value && _value.ToString().Length > 0;
		}

		public object GetValue()
		{
			return _value;
		}

		public void SetPrimaryValue(DataColumn column, object value)
		{
			PrimaryValues[column.ColumnName] = value;
		}

		public void SetPrimaryValuesFromPK(DataRow row)
		{
			foreach (DataColumn column in row.Table.PrimaryKey)
				SetPrimaryValue(column, row[column]);
		}

		public void SetFieldValue(DataRow row, string column)
		{
			_value = row[column];
		}

		public void SetFieldValue(DataColumn column, object value)
		{
			_value = value;
		}
	}
}

namespace SyreRa.EDGE.Forms
{
	public partial class LiteExportMode : Form
	{
		public enum ExportModes
		{
			All,
			Single,
			NoSample
		}

		private readonly RadioButton _all = new RadioButton { Text = "One form per " + Caption(FormatConfig.CustomCaption.Location) + " and " + Caption(FormatConfig.CustomCaption.Sample), Dock = DockStyle.Top, Checked = true };
		private readonly RadioButton _single = new RadioButton { Text = "One form per " + Caption(FormatConfig.CustomCaption.Location), Dock = DockStyle.Top };
		private readonly RadioButton _noSample = new RadioButton { Text = Main.GetInstance().GetCaption(FormatConfig.CustomCaption.Location) + "s without " + Caption(FormatConfig.CustomCaption.Sample) + "s", Dock = DockStyle.Top };

		private static string Caption(FormatConfig.CustomCaption term) => Main.GetInstance().GetCaption(term).ToLower();

		public LiteExportMode()
		{
			Text = "Export to EDGE Lite";
			Width = 340;
			Height = 180;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.Add(_noSample);
			Controls.Add(_single);
			Controls.Add(_all);
			Controls.Add(ok);
			AcceptButton = ok;
		}

		/// <summary>Offers the split by sample only where there are more samples than locations.</summary>
		public void SetRadioButtonsForLocation(int sampleCount, int locationCount)
		{
			_all.Enabled = sampleCount > 0;
			_single.Checked = sampleCount <= locationCount;
		}

		public ExportModes GetExportMode()
		{
			ShowDialog();
			return _single.Checked ? ExportModes.Single : _noSample.Checked ? ExportModes.NoSample : ExportModes.All;
		}
	}
}
