// Stand-in for the host's field results control (SyreRa.EDGE.ucFieldChemistry): a grid of the field result rows of
// the samples it is given (a detail proxy over the result table), which also takes sensor readings and sample values
// for the sample in use.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;

namespace SyreRa.EDGE
{
	public partial class SensorData
	{
		public List<SensorDataEntry> Entries { get; } = new List<SensorDataEntry>();
	}

	public partial class ucFieldChemistry : UserControl
	{
		private readonly DataTableProxyMulti _proxy = new DataTableProxyMulti();
		private readonly UltraGrid _grid = new UltraGrid { Dock = DockStyle.Fill };
		private readonly List<string> _samples = new List<string>();
		private UltraGrid _gridSamples;
		private Format _format;

		public ucFieldChemistry()
		{
			Controls.Add(_grid);
			Form form = null;
			_proxy.AssignUltraGrid(ref _grid, ref form);
		}

		public bool DefaultDeleteAnswerIsYes { get; set; }
		public string FieldName_FieldParameter { get; set; }
		public string TableNameSample { get; set; }
		public string TableNameCalibration { get; set; }
		public string TableNameEquipment { get; set; }
		public bool UnitLock { get; set; }

		public string TableNameResult
		{
			get { return _proxy.TableNameMaster; }
			set { _proxy.TableNameMaster = value; }
		}

		public DataTableProxyMulti GetProxy() => _proxy;

		public UltraGrid GetChemistryGrid() => _grid;

		public int GetRowCount() => _proxy.Rows.Count;

		public void SetGridSamples(UltraGrid gridSamples) => _gridSamples = gridSamples;

		public void FormReadOnly(bool readOnly) => _grid.Enabled = !readOnly;

		public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
		{
			_format = e.Format;
			_proxy.Handler_AfterFormatOpened(sender, e);
		}

		public void Handler_BeforeEddOpened(object sender, EventArgsEdd e) => _proxy.Handler_BeforeEddOpened(sender, e);

		public void Handler_AfterEddOpened(object sender, EventArgsEdd e) => _proxy.Handler_AfterEddOpened(sender, e);

		public void Handler_AfterTabSelected(object sender, ITabForm selectedTab, bool isThisTab) => _proxy.Handler_AfterTabSelected(sender, selectedTab, isThisTab);

		/// <summary>Shows the results of the given samples only.</summary>
		public void FilterSamples(ref List<string> sampleCodes)
		{
			_samples.Clear();
			_samples.AddRange(sampleCodes);
			List<object> values = sampleCodes.Cast<object>().DefaultIfEmpty(string.Empty).ToList();
			_proxy.FilterMasterTable_Master(FormatInfoEQEDD.FIELD_FieldSampleCode, ref values, true);
		}

		public bool IsValidToReceiveSensorData(ref string notReadyReasonMessage)
		{
			if (_proxy.GetTableMaster() == null || _samples.Count != 1)
			{
				notReadyReasonMessage = "Select one sample to receive the readings.";
				return false;
			}
			notReadyReasonMessage = string.Empty;
			return true;
		}

		/// <summary>A new result row of the sample in use, with the sample's values the results copy.</summary>
		private DataRow NewResult()
		{
			DataTable results = _proxy.GetTableMaster();
			DataRow row = results.NewRow();
			row[FormatInfoEQEDD.FIELD_FieldSampleCode] = _samples[0];
			DataTable samples = _format.Edd.Tables[TableNameSample];
			DataRow sample = samples?.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && Convert.ToString(r[FormatInfoEQEDD.FIELD_FieldSampleCode]) == _samples[0]);
			foreach (string column in _proxy.GetCopyMasterToDetail().Concat(new[] { FormatInfoEQEDD.FIELD_LocationColKey }))
				if (sample != null && sample.Table.Columns.Contains(column) && results.Columns.Contains(column))
					row[column] = sample[column];
			Helpers.DataRowHelper.SetRowID(ref row);
			return row;
		}

		public void DisplayData(ref UltraGrid grid, bool displayFlag) => grid.Visible = displayFlag;

		public void MergeData(ref DataRow rowEdd, string eddColumnName, object value)
		{
			if (rowEdd.Table.Columns.Contains(eddColumnName))
				rowEdd[eddColumnName] = value ?? DBNull.Value;
		}

		public void ReceiveSensorData(ref SensorData sd)
		{
			foreach (SensorDataEntry entry in sd.Entries.ToList())
			{
				SensorDataEntry e = entry;
				ReceiveSensorDataEntry(ref e);
			}
		}

		/// <summary>One result row per reading: parameter, value and unit.</summary>
		public void ReceiveSensorDataEntry(ref SensorDataEntry sde)
		{
			string reason = null;
			if (!IsValidToReceiveSensorData(ref reason))
				return;
			foreach (SensorDataEntry.Reading reading in sde.Entries)
			{
				DataRow row = NewResult();
				row[FieldName_FieldParameter ?? "cas_rn"] = reading.Name;
				row["result_value"] = reading.Value;
				row["result_unit"] = reading.Units;
				if (row.Table.Columns.Contains("result_date"))
					row["result_date"] = sde.Time;
				row.Table.Rows.Add(row);
			}
		}

		/// <summary>One result row with the values given by column name.</summary>
		public void ReceiveSampleData(Dictionary<string, string> sampleData)
		{
			string reason = null;
			if (!IsValidToReceiveSensorData(ref reason))
				return;
			DataRow row = NewResult();
			foreach (KeyValuePair<string, string> value in sampleData.Where(v => row.Table.Columns.Contains(v.Key)))
				row[value.Key] = value.Value;
			row.Table.Rows.Add(row);
		}
	}

	/// <summary>Stand-in for the host's chain-of-custody control: the COCs of the given samples; picking one raises COCChange.</summary>
	public partial class ucFieldCoc : UserControl
	{
		public partial class COCEventArgs : EventArgs
		{
			public string COCId { get; set; }
		}

		public delegate void COCChangeEventHandler(object sender, COCEventArgs e);

		private readonly DataTableProxyMulti _proxy = new DataTableProxyMulti { TableNameMaster = FormatInfoEQEDD.TABLE_SampleCOCSPM };
		private readonly UltraGrid _grid = new UltraGrid { Dock = DockStyle.Fill };

		public event COCChangeEventHandler COCChange;

		public ucFieldCoc()
		{
			Controls.Add(_grid);
			Form form = null;
			_proxy.AssignUltraGrid(ref _grid, ref form);
			_grid.AfterSelectChange += (s, e) =>
			{
				UltraGridRow row = _grid.Selected.Rows.FirstOrDefault();
				if (row != null)
					COCChange?.Invoke(this, new COCEventArgs { COCId = Convert.ToString(_proxy.GetValueFromRowMaster(row, "chain_of_custody")) });
			};
		}

		public void Handler_AfterFormatOpened(object sender, EventArgsFormat e) => _proxy.Handler_AfterFormatOpened(sender, e);

		public void Handler_BeforeEddOpened(object sender, EventArgsEdd e) => _proxy.Handler_BeforeEddOpened(sender, e);

		public void Handler_AfterEddOpened(object sender, EventArgsEdd e) => _proxy.Handler_AfterEddOpened(sender, e);

		public void FilterSamples(ref List<string> sampleCodes)
		{
			List<object> values = sampleCodes.Cast<object>().DefaultIfEmpty(string.Empty).ToList();
			_proxy.FilterMasterTable_Master(FormatInfoEQEDD.FIELD_FieldSampleCode, ref values, true);
		}

		public int GetRowCount() => _proxy.Rows.Count;
	}
}
