// Stand-in for the host's grid data proxy (SyreRa.EDGE.Data.DataTableProxyMulti): a proxy table of the EDD master table's
// rows (columns keyed "master|<table>|<name>", names mapped from the EDD columns, plus looked-up reference columns),
// filtered by task, location and column values, bound to an UltraGrid. Edits, additions and deletions in the proxy go
// to the EDD rows; EDD changes made elsewhere come back to the proxy.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Forms;
using SyreRa.EDP;

namespace SyreRa.EDGE.Data
{
	public partial class DataTableProxyMulti
	{
		public enum SpmTables
		{
			None,
			contract_field_sample,
			ContractMagSPM_Samples,
			Location,
			LocationSample,
			Both,
			SampleSpm,
			SPM_ACTIVITY
		}

		private partial class ShownColumn
		{
			public string Name;
			public string Caption;
			public bool ReadOnly;
		}

		private const string REF = "ref|";
		private readonly List<KeyValuePair<string, string>> _mappings = new List<KeyValuePair<string, string>>();
		private readonly List<ShownColumn> _shown = new List<ShownColumn>();
		private readonly Dictionary<string, string[]> _refValues = new Dictionary<string, string[]>();
		private readonly List<string> _checkAll = new List<string>();
		private readonly List<string> _checkOne = new List<string>();
		private readonly List<string> _doNotCopy = new List<string>();
		private readonly Dictionary<string, List<object>> _masterFilters = new Dictionary<string, List<object>>();
		private readonly Dictionary<DataRow, DataRow> _toEdd = new Dictionary<DataRow, DataRow>();
		private readonly Dictionary<DataRow, DataRow> _toProxy = new Dictionary<DataRow, DataRow>();
		private readonly List<string> _taskCodes = new List<string>();
		private readonly HashSet<string> _locations = new HashSet<string>();
		private readonly DataTable _table = new DataTable("proxy");
		private List<DataRow> _copied = new List<DataRow>();
		private List<DataRow> _lastPaste = new List<DataRow>();
		private bool _showAll, _loading;
		private string _writing;
		private Format _format;
		private EddTable _master;
		private UltraGrid _grid;
		private Form _form;

		public DataTableProxyMulti()
		{
			_table.ColumnChanged += Proxy_ColumnChanged;
			_table.RowDeleting += Proxy_RowDeleting;
		}

		public event DataColumnChangeEventHandler ColumnChanged;
		public event DataRowChangeEventHandler RowDeleting;

		public string TableNameMaster { get; set; }
		public SpmTables TableSpm { get; set; }
		public string TableSpmActivityType { get; set; }
		public int DefaultWidthForCardView { get; set; }
		public bool DisableProxyColumnFile { get; set; }
		public bool AddRowsNeedParentRows { get; set; }
		public bool PersistColumnOrder { get; set; }
		public bool ShowCommentLines { get; set; }

		/// <summary>The proxy rows (the master rows that pass the filters).</summary>
		public DataRowCollection Rows => _table.Rows;

		public Format GetFormat() => _format;

		public EddTable GetTableMaster() => _master;

		// ---- column names ----

		private string ProxyName(string eddName) => _mappings.Where(m => m.Key == eddName).Select(m => m.Value).FirstOrDefault() ?? eddName;

		/// <summary>The EDD column of a proxy name: the mapped column when the table has it, else the same name.</summary>
		private string EddName(string proxyName)
		{
			foreach (KeyValuePair<string, string> mapping in _mappings.Where(m => m.Value == proxyName))
				if (_master == null || _master.Columns.Contains(mapping.Key))
					return mapping.Key;
			return proxyName;
		}

		private string Key(string proxyName) => "master|" + TableNameMaster + "|" + proxyName;

		private static string NameOfKey(string key) => key.StartsWith("master|") ? key.Substring(key.LastIndexOf('|') + 1) : key;

		public string GetColumnNameMasterFromEDD(string eddName) => Key(ProxyName(eddName));

		public string GetColumnNameMasterFromProxy(string key) => EddName(NameOfKey(key));

		public DataColumn GetColumnEdd(UltraGridColumn column)
		{
			string name = GetColumnNameMasterFromProxy(column.Key);
			return column.Key.StartsWith(REF) || _master == null || !_master.Columns.Contains(name) ? null : _master.Columns[name];
		}

		// ---- configuration ----

		public void AddMappingMaster(string eddName, string proxyName) => _mappings.Add(new KeyValuePair<string, string>(eddName, proxyName));

		public void ShowColumnMaster(string name, Type type, string caption, bool readOnly)
		{
			_shown.RemoveAll(c => c.Name == name);
			_shown.Add(new ShownColumn { Name = name, Caption = caption, ReadOnly = readOnly });
		}

		public void ShowColumnMaster_DynamicColumn(string name, string caption, object configurator, bool readOnly) => ShowColumnMaster(name, typeof(string), caption, readOnly);

		public void ShowColumnMaster_Boolean(string name, string caption, string trueValue, string falseValue, bool readOnly) => ShowColumnMaster(name, typeof(string), caption, readOnly);

		/// <summary>A yes/no column: shown as text with the given values for true and false.</summary>
		public void ShowColumnMaster_Boolean_Enum(string name, string yes, string no)
		{
			if (!_shown.Any(c => c.Name == name))
				ShowColumnMaster(name, typeof(string), name, false);
		}

		public void ShowColumnMaster_All() => _showAll = true;

		/// <summary>A read-only column showing the reference table's field for the key column's value.</summary>
		public void ShowColumnMaster_RefValue(string keyColumn, string caption, string refTable, string refField)
		{
			_refValues[keyColumn] = new[] { refTable, refField, caption };
		}

		public void SetColumnCaption_Master_RefValue(string keyColumn, string caption)
		{
			if (_refValues.ContainsKey(keyColumn))
				_refValues[keyColumn][2] = caption;
			UltraGridColumn column = GridColumn(REF + keyColumn);
			if (column != null)
				column.Header.Caption = caption;
		}

		/// <summary>Section titles of the card view (not shown by the stand-in).</summary>
		public void ShowColumnMaster_Splitter(string caption, int index)
		{
		}

		public void AddCompletnessCheckAll(string name) => _checkAll.Add(name);

		public void AddCompletnessCheckOne(string name) => _checkOne.Add(name);

		public void DoNotCopyColumnOnCopy(string name) => _doNotCopy.Add(name);

		public void SeparateDateTimeNot(string name)
		{
		}

		public void AddDropDown_FromTable(string name, string tableName, string valueColumn, string descriptionColumn, bool limitToList)
		{
			UltraGridColumn column = GridColumn(Key(name));
			DataTable table = _format?.Rvf?.Tables[tableName] ?? _format?.Edd.Tables[tableName];
			if (column == null || table == null)
				return;
			ValueList list = new ValueList();
			foreach (DataRow row in table.Rows)
				list.ValueListItems.Add(row[valueColumn], Convert.ToString(row.Table.Columns.Contains(descriptionColumn) && !row.IsNull(descriptionColumn) ? row[descriptionColumn] : row[valueColumn]));
			column.ValueList = list;
		}

		// ---- grid ----

		public void AssignUltraGrid(ref UltraGrid grid, ref Form form)
		{
			_grid = grid;
			RegisterGrid(grid);
			_form = form;
			if (_master != null)
				BindGrid();
		}

		private UltraGridColumn GridColumn(string key)
		{
			if (_grid == null || _grid.DisplayLayout.Bands.Count == 0)
				return null;
			return _grid.DisplayLayout.Bands[0].Columns.FirstOrDefault(c => c.Key == key);
		}

		private void BindGrid()
		{
			if (_grid == null)
				return;
			_grid.DataSource = _table;
			foreach (UltraGridColumn column in _grid.DisplayLayout.Bands[0].Columns)
			{
				string name = NameOfKey(column.Key);
				ShownColumn shown = _shown.FirstOrDefault(c => c.Name == name);
				if (column.Key.StartsWith(REF))
				{
					column.Header.Caption = _refValues[column.Key.Substring(REF.Length)][2];
					column.CellActivation = Activation.NoEdit;
				}
				else
				{
					column.Hidden = shown == null && !(_showAll || _shown.Count == 0);
					column.Header.Caption = shown?.Caption ?? name;
					if (shown != null && shown.ReadOnly)
						column.CellActivation = Activation.NoEdit;
				}
			}
		}

		public void CardView(bool cardView, bool refresh)
		{
			if (_grid != null)
				_grid.DisplayLayout.Bands[0].CardView = cardView;
		}

		public void DisplayDataAs(Enums.DataDisplayMode mode) => CardView(mode == Enums.DataDisplayMode.Transpose, true);

		public void FilteringOnOff()
		{
			_grid?.DisplayLayout.Bands[0].ColumnFilters.ClearAllFilters();
		}

		/// <summary>A list of the columns to tick the shown ones.</summary>
		public void ColumnChooser()
		{
			if (_grid == null)
				return;
			using (Form dialog = new Form { Text = "Columns", Width = 260, Height = 400 })
			{
				CheckedListBox list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
				List<UltraGridColumn> columns = _grid.DisplayLayout.Bands[0].Columns.ToList();
				foreach (UltraGridColumn column in columns)
					list.Items.Add(column.Header.Caption, !column.Hidden);
				dialog.Controls.Add(list);
				dialog.ShowDialog(_form);
				for (int i = 0; i < columns.Count; i++)
					columns[i].Hidden = !list.GetItemChecked(i);
			}
		}

		/// <summary>Prints the shown rows (a preview first).</summary>
		public void Print()
		{
			List<string> lines = _table.Rows.Cast<DataRow>().Select(r => string.Join("  ", _table.Columns.Cast<DataColumn>().Where(c => GridColumn(c.ColumnName)?.Hidden != true).Select(c => Convert.ToString(r[c])))).ToList();
			using (PrintDocument document = new PrintDocument { DocumentName = TableNameMaster })
			using (PrintPreviewDialog preview = new PrintPreviewDialog { Document = document })
			{
				int line = 0;
				document.PrintPage += (s, e) =>
				{
					float y = e.MarginBounds.Top;
					using (Font font = new Font(FontFamily.GenericSansSerif, 8))
						while (line < lines.Count && y < e.MarginBounds.Bottom)
						{
							e.Graphics.DrawString(lines[line++], font, Brushes.Black, e.MarginBounds.Left, y);
							y += font.GetHeight(e.Graphics);
						}
					e.HasMorePages = line < lines.Count;
				};
				preview.ShowDialog(_form);
			}
		}

		// ---- host events ----

		public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
		{
			_format = e.Format;
			if (_master != null)
			{
				_master.ColumnChanged -= Master_ColumnChanged;
				_master.RowChanged -= Master_RowChanged;
			}
			_master = _format.Edd.GetTable(TableNameMaster);
			_table.Clear();
			_table.Columns.Clear();
			if (_master == null)
				return;
			List<string> mappedSources = _mappings.Where(m => _master.Columns.Contains(m.Key)).Select(m => m.Value).ToList();
			IEnumerable<DataColumn> columns = _master.Columns.Cast<DataColumn>().Where(c => _mappings.Any(m => m.Key == c.ColumnName) || !mappedSources.Contains(c.ColumnName));
			foreach (DataColumn column in columns.OrderBy(c => _shown.FindIndex(s => s.Name == ProxyName(c.ColumnName)) is int i && i >= 0 ? i : int.MaxValue))
				_table.Columns.Add(Key(ProxyName(column.ColumnName)), column.DataType);
			foreach (string keyColumn in _refValues.Keys)
				_table.Columns.Add(REF + keyColumn, typeof(string));
			_master.ColumnChanged += Master_ColumnChanged;
			_master.RowChanged += Master_RowChanged;
			BindGrid();
		}

		public void Handler_BeforeEddOpened(object sender, EventArgsEdd e)
		{
			_loading = true;
		}

		public void Handler_AfterEddOpened(object sender, EventArgsEdd e)
		{
			_loading = false;
			RefreshTable(true);
		}

		public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
		{
			_taskCodes.Clear();
			_taskCodes.AddRange(e.Tasks().Select(t => t.TaskCode));
			RefreshTable(true);
		}

		public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
		{
			_locations.Clear();
			string locationColumn = _format?.FormatInfo.GetLocationColKey() ?? FormatInfoEQEDD.FIELD_LocationColKey;
			foreach (DataRow location in e.FilteredLocations ?? new List<DataRow>())
				_locations.Add(Convert.ToString(location[locationColumn]));
			RefreshTable(true);
		}

		public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
		{
		}

		public void Handler_AfterTabSelected(object sender, ITabForm selectedTab, bool isThisTab)
		{
			if (isThisTab)
				BindGrid();
		}

		// ---- rows ----

		private string LocationColumn => _format?.FormatInfo.GetLocationColKey() ?? FormatInfoEQEDD.FIELD_LocationColKey;

		private string TaskColumn => EddName(_format?.FormatInfo.GetTaskCodeKey() ?? FormatInfoEQEDD.FIELD_TaskCode);

		private IEnumerable<DataRow> MasterRows => _master == null ? Enumerable.Empty<DataRow>() : _master.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached && (ShowCommentLines || !_master.IsCommentRow(r)));

		private bool Passes(DataRow row)
		{
			if (_taskCodes.Count > 0 && _master.Columns.Contains(TaskColumn) && !_taskCodes.Contains(Convert.ToString(row[TaskColumn])))
				return false;
			if (_locations.Count > 0 && _master.Columns.Contains(LocationColumn) && !_locations.Contains(Convert.ToString(row[LocationColumn])))
				return false;
			foreach (KeyValuePair<string, List<object>> filter in _masterFilters)
			{
				string column = EddName(filter.Key);
				if (_master.Columns.Contains(column) && !filter.Value.Any(v => Convert.ToString(v) == Convert.ToString(row[column])))
					return false;
			}
			return true;
		}

		private void AddProxyRow(DataRow eddRow)
		{
			DataRow proxyRow = _table.NewRow();
			foreach (DataColumn column in _table.Columns)
			{
				if (column.ColumnName.StartsWith(REF))
					proxyRow[column] = RefValue(eddRow, column.ColumnName.Substring(REF.Length));
				else if (column.ColumnName.StartsWith(RESULT))
					proxyRow[column] = ResultRow(eddRow, column.ColumnName)?[COLUMN_RESULT] ?? DBNull.Value;
				else
					proxyRow[column] = eddRow[EddName(NameOfKey(column.ColumnName))];
			}
			_toEdd[proxyRow] = eddRow;
			_toProxy[eddRow] = proxyRow;
			_table.Rows.Add(proxyRow);
			proxyRow.AcceptChanges();
			CopyErrors(eddRow, proxyRow);
		}

		/// <summary>Gives each proxy column the EDD column's errors, as the text of the format handler's ErrorMessage.</summary>
		private void CopyErrors(DataRow eddRow, DataRow proxyRow)
		{
			EddCustomHandler handler = _format.Edd.CustomHandler;
			foreach (DataColumn column in _table.Columns.Cast<DataColumn>().Where(c => !c.ColumnName.StartsWith(REF)))
			{
				string name = EddName(NameOfKey(column.ColumnName));
				string error = eddRow.Table.Columns.Contains(name) ? eddRow.GetColumnError(name) : "";
				proxyRow.SetColumnError(column, string.Join("; ", new EddError(error).Errors.Select(e => handler == null ? e.ToString() : handler.ErrorMessage(e))));
			}
		}

		private object RefValue(DataRow eddRow, string keyColumn)
		{
			string[] reference = _refValues[keyColumn];
			string column = EddName(keyColumn);
			DataTable refTable = _format.Edd.Tables[reference[0]];
			if (refTable == null || !refTable.Columns.Contains(column) || !refTable.Columns.Contains(reference[1]) || !eddRow.Table.Columns.Contains(column))
				return DBNull.Value;
			DataRow found = refTable.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && Convert.ToString(r[column]) == Convert.ToString(eddRow[column]));
			return found == null ? DBNull.Value : found[reference[1]];
		}

		/// <summary>Reads the master rows that pass the filters into the proxy again.</summary>
		public void RefreshTable(bool keepLayout)
		{
			if (_master == null || _loading)
				return;
			_loading = true;
			try
			{
				_table.Clear();
				_toEdd.Clear();
				_toProxy.Clear();
				foreach (DataRow row in MasterRows.Where(Passes).ToList())
					AddProxyRow(row);
			}
			finally
			{
				_loading = false;
			}
		}

		public void RefreshRows() => RefreshTable(true);

		public DataRow GetEddMasterRow(ref DataRow proxyRow) => GetEddMasterRow(proxyRow);

		private DataRow GetEddMasterRow(DataRow proxyRow)
		{
			DataRow row;
			return proxyRow != null && _toEdd.TryGetValue(proxyRow, out row) ? row : null;
		}

		public DataRow GetProxyRow(UltraGridCell cell) => (cell.Row.ListObject as DataRowView)?.Row;

		public object GetValueFromRowMaster(UltraGridRow row, string name)
		{
			DataRow proxyRow = (row?.ListObject as DataRowView)?.Row;
			if (proxyRow == null)
				return null;
			if (_table.Columns.Contains(Key(name)))
				return proxyRow[Key(name)];
			DataRow eddRow = GetEddMasterRow(proxyRow);
			return eddRow != null && eddRow.Table.Columns.Contains(name) ? eddRow[name] : null;
		}

		private List<UltraGridRow> SelectedGridRows => _grid == null ? new List<UltraGridRow>() : _grid.Selected.Rows.ToList();

		public List<DataRow> GetSelectedRowsEdd() => SelectedGridRows.Select(r => GetEddMasterRow((r.ListObject as DataRowView)?.Row)).Where(r => r != null).ToList();

		public void SelectRows(Enums.RowSelectionMode mode, bool visibleOnly = false)
		{
			if (_grid == null)
				return;
			foreach (UltraGridRow row in _grid.Rows.Where(r => !r.HiddenResolved))
			{
				switch (mode)
				{
					case Enums.RowSelectionMode.SelectAll:
					case Enums.RowSelectionMode.SelectAllRows:
					case Enums.RowSelectionMode.All:
						row.Selected = true;
						break;
					case Enums.RowSelectionMode.SelectInvert:
						row.Selected = !row.Selected;
						break;
					case Enums.RowSelectionMode.SelectNone:
						row.Selected = false;
						break;
				}
			}
		}

		private DataRow NewMasterRow(DataRow parentRow, object taskCode)
		{
			DataRow row = _master.NewRow();
			foreach (string column in new[] { LocationColumn, FormatInfoEQEDD.FIELD_FieldSampleCode })
				if (parentRow != null && parentRow.Table.Columns.Contains(column) && _master.Columns.Contains(column))
					row[column] = parentRow[column];
			if (taskCode != null && _master.Columns.Contains(TaskColumn))
				row[TaskColumn] = taskCode;
			Helpers.DataRowHelper.SetRowID(ref row);
			return row;
		}

		/// <summary>Adds a master row for each parent row (location or sample), with its location, sample and the task.</summary>
		public List<DataRow> AddRows(ref List<DataRow> parentRows, object taskCode, string source, bool select, object values) => AddMasterRows(parentRows, taskCode, null);

		public List<DataRow> AddRows_Master_Activity(List<DataRow> locations, object taskCode, string activityType)
		{
			string column = EddName("activity_type");
			return AddMasterRows(locations, taskCode, row =>
			{
				if (_master.Columns.Contains(column))
					row[column] = (object)activityType ?? DBNull.Value;
			});
		}

		private List<DataRow> AddMasterRows(List<DataRow> parentRows, object taskCode, Action<DataRow> initialize)
		{
			List<DataRow> added = new List<DataRow>();
			foreach (DataRow parent in parentRows ?? new List<DataRow>())
			{
				DataRow row = NewMasterRow(parent, taskCode);
				initialize?.Invoke(row);
				_master.Rows.Add(row);
				added.Add(row);
			}
			return added;
		}

		public void RemoveRows()
		{
			foreach (DataRow row in SelectedGridRows.Select(r => (r.ListObject as DataRowView)?.Row).Where(r => r != null).ToList())
				row.Delete();
		}

		public void CopyRows() => _copied = GetSelectedRowsEdd();

		/// <summary>Pastes copies of the copied rows; with location, one copy per location selected in the location chooser.</summary>
		public void PasteRows(bool toSelectedLocations)
		{
			List<DataRow> locations = toSelectedLocations ? Main.GetInstance().GetLocationChooser().GetSelectedLocations() : new List<DataRow> { null };
			_lastPaste = new List<DataRow>();
			foreach (DataRow source in _copied.Where(r => r.RowState != DataRowState.Deleted))
				foreach (DataRow location in locations)
				{
					DataRow row = _master.NewRow();
					foreach (DataColumn column in _master.Columns.Cast<DataColumn>().Where(c => !_doNotCopy.Contains(ProxyName(c.ColumnName)) && c.ColumnName != FormatInfoEQEDD.EDGE_rowID))
						row[column] = source[column];
					if (location != null)
						row[LocationColumn] = location[LocationColumn];
					Helpers.DataRowHelper.SetRowID(ref row);
					_master.Rows.Add(row);
					_lastPaste.Add(row);
				}
		}

		/// <summary>Copies the selected rows' shown values as tab-separated text.</summary>
		public void ExcelCopy()
		{
			IEnumerable<DataColumn> columns = _table.Columns.Cast<DataColumn>().Where(c => GridColumn(c.ColumnName)?.Hidden != true);
			string text = string.Join(Environment.NewLine, SelectedGridRows.Select(r => ((DataRowView)r.ListObject).Row).Select(r => string.Join("\t", columns.Select(c => Convert.ToString(r[c])))));
			if (text.Length > 0)
				Clipboard.SetText(text);
		}

		/// <summary>Adds a row per line of tab-separated text, values in the shown column order.</summary>
		public void ExcelPaste()
		{
			List<DataColumn> columns = _table.Columns.Cast<DataColumn>().Where(c => !c.ColumnName.StartsWith(REF) && GridColumn(c.ColumnName)?.Hidden != true).ToList();
			_lastPaste = new List<DataRow>();
			foreach (string line in Clipboard.GetText().Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
			{
				DataRow row = NewMasterRow(null, null);
				string[] values = line.Split('\t');
				for (int i = 0; i < values.Length && i < columns.Count; i++)
					if (values[i].Length > 0)
						row[EddName(NameOfKey(columns[i].ColumnName))] = values[i];
				_master.Rows.Add(row);
				_lastPaste.Add(row);
			}
		}

		public void ExcelUndo()
		{
			foreach (DataRow row in _lastPaste.Where(r => r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached))
				row.Delete();
			_lastPaste.Clear();
		}

		/// <summary>Copies the active cell's value into the same column of the selected rows.</summary>
		public void AutoFill()
		{
			UltraGridCell cell = _grid?.ActiveCell;
			if (cell == null)
				return;
			foreach (UltraGridRow row in SelectedGridRows.Where(r => r != cell.Row))
				row.Cells[cell.Column].Value = cell.Value;
		}

		public void FilterMasterTable_Master(string name, ref List<object> values, bool refresh)
		{
			if (values == null || values.All(v => v == null))
				_masterFilters.Remove(name);
			else
				_masterFilters[name] = values;
			RefreshTable(true);
		}

		public void FilterMasterTable_SPM(string name, string value)
		{
			List<object> values = new List<object> { value };
			FilterMasterTable_Master(name, ref values, true);
		}

		/// <summary>True when the format's planned (SPM) table for this proxy has rows.</summary>
		public bool HasSpmData() => SpmTable?.Rows.Count > 0;

		private DataTable SpmTable => TableSpm == SpmTables.None || _format == null ? null : _format.Edd.Tables[TableSpm == SpmTables.Location ? FormatInfoEQEDD.TABLE_Location : TableSpm == SpmTables.SPM_ACTIVITY ? "ActivitySPM_v1" : FormatInfoEQEDD.TABLE_ContractMagSPM];

		// ---- sync with the EDD ----

		private void Proxy_ColumnChanged(object sender, DataColumnChangeEventArgs e)
		{
			if (_loading)
				return;
			DataRow eddRow = GetEddMasterRow(e.Row);
			if (eddRow != null && e.Column.ColumnName.StartsWith(RESULT))
				SetResultValue(eddRow, e.Column.ColumnName, e.ProposedValue);
			else if (eddRow != null && !e.Column.ColumnName.StartsWith(REF))
			{
				string column = EddName(NameOfKey(e.Column.ColumnName));
				if (eddRow.Table.Columns.Contains(column))
				{
					_writing = column;
					try
					{
						eddRow[column] = e.ProposedValue ?? DBNull.Value;
					}
					finally
					{
						_writing = null;
					}
					UpdateRefValues(eddRow, e.Row);
				}
			}
			ColumnChanged?.Invoke(this, e);
		}

		private void Proxy_RowDeleting(object sender, DataRowChangeEventArgs e)
		{
			if (_loading)
				return;
			RowDeleting?.Invoke(this, e);
			DataRow eddRow = GetEddMasterRow(e.Row);
			if (eddRow != null)
			{
				_toEdd.Remove(e.Row);
				_toProxy.Remove(eddRow);
				if (eddRow.RowState != DataRowState.Deleted && eddRow.RowState != DataRowState.Detached)
					eddRow.Delete();
			}
		}

		private void UpdateRefValues(DataRow eddRow, DataRow proxyRow)
		{
			bool loading = _loading;
			_loading = true;
			try
			{
				foreach (string keyColumn in _refValues.Keys)
					proxyRow[REF + keyColumn] = RefValue(eddRow, keyColumn);
			}
			finally
			{
				_loading = loading;
			}
		}

		private void Master_ColumnChanged(object sender, DataColumnChangeEventArgs e)
		{
			DataRow proxyRow;
			if (e.Column.ColumnName == _writing || _loading || !_toProxy.TryGetValue(e.Row, out proxyRow))
				return;
			string key = Key(ProxyName(e.Column.ColumnName));
			if (!_table.Columns.Contains(key))
				return;
			_loading = true;
			try
			{
				proxyRow[key] = e.ProposedValue ?? DBNull.Value;
				proxyRow.AcceptChanges();
			}
			finally
			{
				_loading = false;
			}
			UpdateRefValues(e.Row, proxyRow);
		}

		private void Master_RowChanged(object sender, DataRowChangeEventArgs e)
		{
			DataRow proxyRow;
			if (!_loading && e.Action == DataRowAction.Change && _toProxy.TryGetValue(e.Row, out proxyRow))
				CopyErrors(e.Row, proxyRow);
			if (_loading || e.Action != DataRowAction.Add || _toProxy.ContainsKey(e.Row) || !Passes(e.Row))
				return;
			_loading = true;
			try
			{
				AddProxyRow(e.Row);
			}
			finally
			{
				_loading = false;
			}
		}

		// ---- status ----

		private IEnumerable<DataRow> LocationRows(DataRow locationRow)
		{
			string location = Convert.ToString(locationRow?[LocationColumn]);
			return MasterRows.Where(r => _master.Columns.Contains(LocationColumn) && Convert.ToString(r[LocationColumn]) == location);
		}

		public int TabRowsCount(DataRow locationRow) => LocationRows(locationRow).Count();

		public bool TabInError(DataRow locationRow) => LocationRows(locationRow).Any(r => r.HasErrors);

		public bool HasSPMRows(DataRow locationRow)
		{
			DataTable spm = SpmTable;
			string location = Convert.ToString(locationRow?[LocationColumn]);
			return spm != null && spm.Columns.Contains(LocationColumn) && spm.Rows.Cast<DataRow>().Any(r => r.RowState != DataRowState.Deleted && Convert.ToString(r[LocationColumn]) == location);
		}

		public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
		{
			List<string> codes = (tasks ?? new List<Task>()).Select(t => t.TaskCode).ToList();
			return LocationRows(locationRow).Where(r => codes.Count == 0 || !_master.Columns.Contains(TaskColumn) || codes.Contains(Convert.ToString(r[TaskColumn]))).ToList();
		}

		public void EvaluateErrorCounter(List<DataRow> rows, ref int errorCount) => errorCount += rows.Count(r => r.HasErrors);

		private static bool Filled(DataRow row, string column) => row.Table.Columns.Contains(column) && !row.IsNull(column) && Convert.ToString(row[column]).Length > 0;

		/// <summary>A row is complete when every "all" column and at least one "one" column has a value.</summary>
		public bool IsComplete(DataRow row) => _checkAll.All(c => Filled(row, EddName(c))) && (_checkOne.Count == 0 || _checkOne.Any(c => Filled(row, EddName(c))));

		public void EvaluateRowCounters(List<DataRow> rows, ref int rowCount, ref int completeCount, ref int incompleteCount)
		{
			rowCount += rows.Count;
			int complete = rows.Count(IsComplete);
			completeCount += complete;
			incompleteCount += rows.Count - complete;
		}
	}
}

namespace SyreRa.EDGE.Data
{
	public partial class DataTableProxyMulti
	{
		private readonly List<string> _copyToDetail = new List<string>();

		/// <summary>One Lite form per selected row (or per shown row when none is selected), with the row's master values.</summary>
		public List<LiteForm> GetLiteForms(string title, ref string errorMessage)
		{
			List<DataRow> rows = GetSelectedRowsEdd();
			if (rows.Count == 0)
				rows = _toEdd.Values.ToList();
			if (rows.Count == 0)
			{
				errorMessage = "There are no rows to export.";
				return new List<LiteForm>();
			}
			List<LiteForm> forms = new List<LiteForm>();
			foreach (DataRow row in rows)
			{
				LiteForm form = new LiteForm(_master.Columns.Contains(TaskColumn) ? Convert.ToString(row[TaskColumn]) : null, Convert.ToString(row[LocationColumn]), title);
				form.AddGroup(new LiteFormFieldGroup(form, TableNameMaster, title)).Rows.Add(row);
				forms.Add(form);
			}
			return forms;
		}

		/// <summary>Adds this proxy's rows of the form's location as a group of the form.</summary>
		public void AddToLiteForm_Master(LiteForm form, string caption)
		{
			LiteFormFieldGroup group = form.AddGroup(new LiteFormFieldGroup(form, TableNameMaster, caption));
			group.Rows.AddRange(MasterRows.Where(r => _master.Columns.Contains(LocationColumn) && Convert.ToString(r[LocationColumn]) == form.Location));
		}

		/// <summary>Adds the shown detail rows of the form's samples as a group of the form.</summary>
		public void AddToLiteForm_Detail(LiteForm form, string caption, bool allRows)
		{
			LiteFormFieldGroup group = form.AddGroup(new LiteFormFieldGroup(form, TableNameMaster, caption));
			HashSet<string> samples = new HashSet<string>(form.GetGroups().SelectMany(g => g.Rows).Where(r => r.Table.Columns.Contains(FormatInfoEQEDD.FIELD_FieldSampleCode)).Select(r => Convert.ToString(r[FormatInfoEQEDD.FIELD_FieldSampleCode])));
			group.Rows.AddRange(_toEdd.Values.Where(r => allRows || samples.Contains(Convert.ToString(r[FormatInfoEQEDD.FIELD_FieldSampleCode]))));
		}

		/// <summary>Names a master column whose value new detail rows take from their master row.</summary>
		public void CopyMasterToDetail(string name) => _copyToDetail.Add(name);

		public List<string> GetCopyMasterToDetail() => _copyToDetail;

		public bool IsVisibleResultColumns() => _grid != null && _grid.DisplayLayout.Bands[0].Columns.Any(c => !c.Hidden);

		/// <summary>The active row and the file settings of its table; false without either.</summary>
		public bool GetAttachmentData(ref DataRow eddRow, ref DataRow fileInfo)
		{
			eddRow = GetSelectedRowsEdd().FirstOrDefault() ?? GetEddMasterRow((_grid?.ActiveRow?.ListObject as DataRowView)?.Row);
			fileInfo = _format?.Config.GetFileAttachementInfo(TableNameMaster).FirstOrDefault();
			return eddRow != null && fileInfo != null;
		}

		/// <summary>Attaches a file chosen by the user to the active row (a row of the format's file table).</summary>
		public void AttachFile()
		{
			DataRow eddRow = null, fileInfo = null;
			if (!GetAttachmentData(ref eddRow, ref fileInfo) || !(_format.FormatInfo is IFormatInfoFile files))
				return;
			using (OpenFileDialog dialog = new OpenFileDialog())
			{
				if (dialog.ShowDialog(_form) != DialogResult.OK)
					return;
				DataRow fileRow = files.AddFileRow(ref eddRow, ref fileInfo);
				fileRow[files.GetColumnFileName()] = dialog.FileName;
			}
		}
	}
}
