// Stand-in for the host's grid data proxy (SyreRa.EDGE.Data.DataTableProxyMulti): the results side the custom forms'
// field results controls use. The detail table holds one result row per sample and analyte (the analyte in the
// EddField_FieldParameter column, its group in method_analyte_group_code); the proxy keeps which groups and analytes are
// shown, the extra rows (group, unit, equipment, fraction, date), the samples whose results are shown, and the result
// rows that pass (groups shown or analytes shown one by one), shown as one proxy column per shown analyte holding the
// sample's result_value (an edit goes to that result row, or adds it). A sensor reading adds result rows to the current
// sample.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SyreRa.EDGE.Data
{
	public delegate void AfterSensorDataImportEventHandler(object sender);

	public partial class DataTableProxyMulti : IReceiverSensorData
	{
		/// <summary>An EDD column and the planned (SPM) column it takes its value from.</summary>
		public partial class Mapping
		{
			public string EddColumnName { get; set; }

			public string SpmColumnName { get; set; }
		}

		private const string COLUMN_GROUP = "method_analyte_group_code";
		private const string COLUMN_SAMPLE = "sys_sample_code";
		private const string TABLE_GROUP = "rt_mth_anl_group";
		private const string SEPARATOR = "|";
		private const string RESULT = "result|";
		private const string COLUMN_RESULT = "result_value";
		private const string TABLE_MEMBER = "rt_mth_anl_group_member";

		private readonly List<string> _shownGroups = new List<string>();
		private readonly HashSet<string> _shownAnalytes = new HashSet<string>();
		private readonly HashSet<string> _hiddenAnalytes = new HashSet<string>();
		private readonly List<string> _sortMaster = new List<string>();
		private List<object> _resultSamples = new List<object>();
		private List<object> _resultSamplesSpm = new List<object>();
		private List<DataRow> _detailRows = new List<DataRow>();
		private DataRow _currentMasterRow;

		public event AfterSensorDataImportEventHandler AfterSensorDataImport;

		public string TableNameDetail { get; set; }
		public string TableNameCalibration { get; set; }
		public string TableNameEquipment { get; set; }
		public string EddField_FieldParameter { get; set; } = "cas_rn";
		public bool ShowColumnsSPM { get; set; }
		public bool UnitLock { get; set; }
		public bool DefaultDeleteAnswerIsYes { get; set; }
		public bool ShowRowGroup { get; set; }
		public bool ShowRowUnit { get; set; }
		public bool ShowRowEquipment { get; set; }
		public bool ShowRowFraction { get; set; }
		public bool ShowRowDate { get; set; }

		/// <summary>Result rows shown whatever the groups shown (e.g. rows just added).</summary>
		public List<DataRow> ShowHideDetailRows_KeepVisible { get; set; }

		public bool ShowAllMasterColum
		{
			get { return _showAll; }
			set { _showAll = value; }
		}

		private DataTable Detail => _format != null && TableNameDetail != null && _format.Edd.Tables.Contains(TableNameDetail) ? _format.Edd.Tables[TableNameDetail] : null;

		public void AddMappingMaster(List<Mapping> mappings)
		{
			foreach (Mapping mapping in mappings)
				AddMappingMaster(mapping.EddColumnName, mapping.SpmColumnName);
		}

		/// <summary>Adds a column to the master rows' sort order (the first added sorts first).</summary>
		public void SortByColumnMaster(string name)
		{
			_sortMaster.Add(name);
			string[] keys = _sortMaster.Select(n => Key(ProxyName(n))).Where(_table.Columns.Contains).ToArray();
			_table.DefaultView.Sort = string.Join(",", keys);
		}

		public void HideColumnMaster(string name, bool hide)
		{
			UltraWinGridColumn(name, hide);
		}

		private void UltraWinGridColumn(string name, bool hide)
		{
			Infragistics.Win.UltraWinGrid.UltraGridColumn column = GridColumn(Key(ProxyName(name)));
			if (column != null)
				column.Hidden = hide;
		}

		/// <summary>Shows only these EDD master rows (matched on their row id, else their location).</summary>
		public void FilterMasterTable_EddRows(ref List<DataRow> rows)
		{
			string column = _master != null && _master.Columns.Contains(FormatInfoEQEDD.EDGE_rowID) ? FormatInfoEQEDD.EDGE_rowID : FormatInfoEQEDD.FIELD_LocationColKey;
			List<object> values = rows.Where(r => r != null).Select(r => r[column]).ToList();
			FilterMasterTable_Master(column, ref values, true);
		}

		public void SetCurrentMasterRow(DataRow row)
		{
			_currentMasterRow = row;
		}

		/// <summary>Shows the results of these samples.</summary>
		public void FilterDetailTable_Result(ref List<object> sampleCodes)
		{
			_resultSamples = sampleCodes ?? new List<object>();
			ShowHideDetailRows();
		}

		/// <summary>Shows the planned results of these samples too.</summary>
		public void FilterDetailTable_Result_SPM(ref List<object> sampleCodes)
		{
			_resultSamplesSpm = sampleCodes ?? new List<object>();
			ShowHideDetailRows();
		}

		/// <summary>
		/// Shows exactly the given groups; without a list, the groups the shown samples (those whose results are shown and
		/// the master rows shown) have results in (the list is then filled with them).
		/// </summary>
		public void ShowResultGroups(ref List<string> groups)
		{
			if (groups == null)
				groups = ResultRowsOfSamples(_toEdd.Values.Where(r => r.Table.Columns.Contains(COLUMN_SAMPLE)).Select(r => r[COLUMN_SAMPLE]))
					.Where(r => !r.IsNull(COLUMN_GROUP)).Select(r => r[COLUMN_GROUP].ToString()).Distinct().ToList();
			_shownGroups.Clear();
			_shownGroups.AddRange(groups);
			_shownAnalytes.Clear();
			_hiddenAnalytes.Clear();
			ShowHideDetailRows();
		}

		/// <summary>Shows or hides a group's analytes (the field names the analyte column; the prefix, the captions).</summary>
		public void ShowResultGroup(string group, string field, bool show, string prefix)
		{
			_shownGroups.Remove(group);
			if (show)
				_shownGroups.Add(group);
			foreach (string key in _shownAnalytes.Concat(_hiddenAnalytes).Where(k => k.StartsWith(group + SEPARATOR)).ToList())
			{
				_shownAnalytes.Remove(key);
				_hiddenAnalytes.Remove(key);
			}
		}

		/// <summary>Shows or hides the group row.</summary>
		public void ShowResultGroup(bool show)
		{
			ShowRowGroup = show;
		}

		public void ShowResultIndividual(string group, string field, string analyte, bool show)
		{
			string key = group + SEPARATOR + analyte;
			(show ? _hiddenAnalytes : _shownAnalytes).Remove(key);
			(show ? _shownAnalytes : _hiddenAnalytes).Add(key);
		}

		public void ShowAllResultGroups(bool show)
		{
			List<string> all = _format != null && _format.Rvf.Tables.Contains(TABLE_GROUP)
				? _format.Rvf.Tables[TABLE_GROUP].Rows.Cast<DataRow>().Select(r => r[COLUMN_GROUP].ToString()).ToList()
				: new List<string>();
			List<string> groups = show ? all : new List<string>();
			ShowResultGroups(ref groups);
		}

		public bool IsVisibleResultColumn(string group, string field, string analyte)
		{
			string key = group + SEPARATOR + analyte;
			return _shownAnalytes.Contains(key) || (_shownGroups.Contains(group) && !_hiddenAnalytes.Contains(key));
		}

		public void ShowResultEquipment(bool show) => ShowRowEquipment = show;

		public void ShowResultUnit(bool show) => ShowRowUnit = show;

		public void ShowResultDate(bool show) => ShowRowDate = show;

		private IEnumerable<DataRow> ResultRowsOfSamples(IEnumerable<object> moreSamples = null)
		{
			DataTable detail = Detail;
			if (detail == null)
				return Enumerable.Empty<DataRow>();
			HashSet<string> samples = new HashSet<string>(_resultSamples.Concat(_resultSamplesSpm).Concat(moreSamples ?? Enumerable.Empty<object>()).Select(Convert.ToString));
			return detail.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && samples.Contains(r[COLUMN_SAMPLE].ToString()));
		}

		/// <summary>Works out the result rows shown: those of the shown samples whose analyte is shown, and the rows kept visible.</summary>
		public void ShowHideDetailRows()
		{
			string field = EddField_FieldParameter;
			_detailRows = ResultRowsOfSamples()
				.Where(r => (ShowHideDetailRows_KeepVisible != null && ShowHideDetailRows_KeepVisible.Contains(r))
					|| IsVisibleResultColumn(r[COLUMN_GROUP].ToString(), field, r.Table.Columns.Contains(field) ? r[field].ToString() : string.Empty))
				.ToList();
			ShowResultColumns();
		}

		/// <summary>
		/// One proxy column per shown analyte (the analytes of the shown groups and those shown one by one, and the analytes
		/// of the result rows shown), keyed "result|group|analyte", holding each sample's result_value.
		/// </summary>
		private void ShowResultColumns()
		{
			string field = EddField_FieldParameter;
			DataTable members = _format?.Rvf.Tables[TABLE_MEMBER];
			if (Detail == null || _master == null || !Detail.Columns.Contains(field) || !Detail.Columns.Contains(COLUMN_RESULT))
				return;
			IEnumerable<string> analytes = _shownAnalytes;
			if (members != null && members.Columns.Contains(field))
				analytes = analytes.Concat(members.Rows.Cast<DataRow>().Where(r => _shownGroups.Contains(r[COLUMN_GROUP].ToString())).Select(r => r[COLUMN_GROUP] + SEPARATOR + r[field]));
			List<string> keys = analytes.Where(k => k.IndexOf('[') < 0 && IsVisibleResultColumn(k.Substring(0, k.IndexOf(SEPARATOR)), field, k.Substring(k.IndexOf(SEPARATOR) + 1)))
				.Concat(_detailRows.Select(r => r[COLUMN_GROUP] + SEPARATOR + r[field])).Select(k => RESULT + k).Distinct().ToList();
			List<DataColumn> removed = _table.Columns.Cast<DataColumn>().Where(c => c.ColumnName.StartsWith(RESULT) && !keys.Contains(c.ColumnName)).ToList();
			List<string> added = keys.Where(k => !_table.Columns.Contains(k)).ToList();
			foreach (DataColumn column in removed)
				_table.Columns.Remove(column);
			_shown.RemoveAll(c => c.Name.StartsWith(RESULT) && !keys.Contains(c.Name));
			foreach (string key in added)
			{
				_table.Columns.Add(key, typeof(string));
				ShowColumnMaster(key, typeof(string), key.Substring(key.LastIndexOf(SEPARATOR) + 1), false);
			}
			bool loading = _loading;
			_loading = true;
			try
			{
				foreach (KeyValuePair<DataRow, DataRow> rows in _toEdd)
				{
					foreach (string key in keys)
						rows.Key[key] = ResultRow(rows.Value, key)?[COLUMN_RESULT] ?? DBNull.Value;
					rows.Key.AcceptChanges();
				}
			}
			finally
			{
				_loading = loading;
			}
			if (removed.Count > 0 || added.Count > 0)
				BindGrid();
		}

		/// <summary>The sample's result row of the column's group and analyte (null when it has none).</summary>
		private DataRow ResultRow(DataRow sampleRow, string key)
		{
			string[] parts = key.Substring(RESULT.Length).Split(new[] { SEPARATOR }, 2, StringSplitOptions.None);
			string sample = sampleRow[COLUMN_SAMPLE].ToString();
			return Detail?.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && r[COLUMN_SAMPLE].ToString() == sample
				&& r[COLUMN_GROUP].ToString() == parts[0] && r[EddField_FieldParameter].ToString() == parts[1]);
		}

		/// <summary>Writes a value typed in a result column to the sample's result row, adding the row when it has none.</summary>
		private void SetResultValue(DataRow sampleRow, string key, object value)
		{
			DataRow row = ResultRow(sampleRow, key);
			if (row == null)
			{
				if (value == null || value == DBNull.Value || value.ToString().Length == 0)
					return;
				string[] parts = key.Substring(RESULT.Length).Split(new[] { SEPARATOR }, 2, StringSplitOptions.None);
				row = Detail.NewRow();
				foreach (string column in new[] { COLUMN_SAMPLE, "sys_loc_code", "task_code" }.Concat(_copyToDetail).Where(c => Detail.Columns.Contains(c) && sampleRow.Table.Columns.Contains(c)))
					row[column] = sampleRow[column];
				row[COLUMN_GROUP] = parts[0];
				row[EddField_FieldParameter] = parts[1];
				row[COLUMN_RESULT] = value;
				Detail.Rows.Add(row);
				return;
			}
			row[COLUMN_RESULT] = value ?? DBNull.Value;
		}

		public void RefreshRowsVisible() => ShowHideDetailRows();

		public bool IsValidToReceiveSensorData(ref string notReadyReasonMessage)
		{
			if (_currentMasterRow == null || Detail == null)
			{
				notReadyReasonMessage = "Select a sample first.";
				return false;
			}
			return true;
		}

		/// <summary>Adds one result row per reading to the current sample.</summary>
		public void ReceiveSensorDataEntry(ref SensorDataEntry sde)
		{
			foreach (SensorDataEntry.Reading reading in sde.Entries)
				AddResult(reading.Name, reading.Value, reading.Units);
			AfterSensorDataImport?.Invoke(this);
		}

		public void ReceiveSampleData(Dictionary<string, string> sampleData)
		{
			foreach (KeyValuePair<string, string> value in sampleData)
				AddResult(value.Key, value.Value, null);
			AfterSensorDataImport?.Invoke(this);
		}

		private void AddResult(string analyte, string value, string unit)
		{
			DataTable detail = Detail;
			if (_currentMasterRow == null || detail == null)
				return;
			DataRow row = detail.NewRow();
			foreach (string column in new[] { COLUMN_SAMPLE, "sys_loc_code", "task_code" }.Where(c => detail.Columns.Contains(c) && _currentMasterRow.Table.Columns.Contains(c)))
				row[column] = _currentMasterRow[column];
			row[EddField_FieldParameter] = analyte;
			if (detail.Columns.Contains("result_value"))
				row["result_value"] = value;
			if (unit != null && detail.Columns.Contains("result_unit"))
				row["result_unit"] = unit;
			detail.Rows.Add(row);
		}
	}
}
