// Stand-in for the host's parts of preparing an EDD for signing and submitting (SyreRa.EDGE.FormatInfoEQEDD shared
// members, FormatInfoEQEDD_FileInfo, Task, Helpers.EdpHelper, Forms.PhotoManager, Forms.SignSubmitPrepare): the choice
// of what to submit (chains of custody, locations or tasks) and the EDD clean-ups a format's FormatInfo calls.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class FormatInfoEQEDD
	{
		private static IEnumerable<DataRow> Live(DataTable table) => table == null ? Enumerable.Empty<DataRow>() : table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached);

		/// <summary>Filters the EDD before it is signed; true to go on.</summary>
		public virtual bool PrepareForSignAndSubmit(ref EddFormatDefinition edd, ref bool loadEDP)
		{
			return true;
		}

		/// <summary>One coc_analysis row per chain of custody and sample of the sample COC table.</summary>
		protected void CreateCOCAnalysisSection(EddFormatDefinition edd)
		{
			DataTable analysis = edd.Tables["coc_analysis"];
			DataTable cocs = edd.Tables[TABLE_SampleCOCSPM];
			if (analysis == null || cocs == null)
				return;
			foreach (DataRow coc in Live(cocs))
			{
				string filter = string.Format("chain_of_custody = '{0}' AND sys_sample_code = '{1}'", Convert.ToString(coc["chain_of_custody"]).Replace("'", "''"), Convert.ToString(coc[FIELD_FieldSampleCode]).Replace("'", "''"));
				if (analysis.Columns.Contains("chain_of_custody") && analysis.Columns.Contains(FIELD_FieldSampleCode) && analysis.Select(filter).Length == 0)
					analysis.Rows.Add(analysis.Columns.Cast<DataColumn>().Select(c => cocs.Columns.Contains(c.ColumnName) ? coc[c.ColumnName] : DBNull.Value).ToArray());
			}
		}

		/// <summary>Of the results of a sample and parameter, the most recent is reportable ("Yes"), the others not ("No").</summary>
		public static void MarkMostRecentResultAsReportable(FormatInfoEQEDD formatInfo, EddFormatDefinition edd)
		{
			DataTable results = edd.Tables[TABLE_FieldResults];
			if (results == null || !results.Columns.Contains("reportable_result"))
				return;
			foreach (var group in Live(results).GroupBy(r => Convert.ToString(r[FIELD_FieldSampleCode]) + "|" + Convert.ToString(r["cas_rn"])))
			{
				DataRow latest = group.OrderByDescending(r => r.IsNull("result_date") ? DateTime.MinValue : Convert.ToDateTime(r["result_date"])).First();
				foreach (DataRow row in group)
					row["reportable_result"] = row == latest ? "Yes" : "No";
			}
		}

		/// <summary>A depth-to-water field result (cas_rn DTW) becomes a water level row of its location and date when there is none.</summary>
		public static void CopyDtwResultToWaterLevels(FormatInfoEQEDD formatInfo, EddFormatDefinition edd)
		{
			DataTable results = edd.Tables[TABLE_FieldResults];
			DataTable levels = edd.Tables[TABLE_WaterLevel];
			if (results == null || levels == null)
				return;
			foreach (DataRow result in Live(results).Where(r => Convert.ToString(r["cas_rn"]) == "DTW").ToList())
			{
				if (Live(levels).Any(l => Convert.ToString(l[FIELD_LocationColKey]) == Convert.ToString(result[FIELD_LocationColKey]) && Equals(l["measurement_date"], result["result_date"])))
					continue;
				DataRow level = levels.NewRow();
				level[FIELD_LocationColKey] = result[FIELD_LocationColKey];
				level["measurement_date"] = result["result_date"];
				level["water_level_depth"] = result["result_value"];
				levels.Rows.Add(level);
			}
		}
	}

	/// <summary>The file rows of a record: place_type from the file settings, place_code the record's value of the settings' place_code column.</summary>
	public static partial class FormatInfoEQEDD_FileInfo
	{
		private static object PlaceCode(DataRow eddRow, DataRow infoRow)
		{
			string column = Convert.ToString(infoRow["place_code"]);
			return eddRow.Table.Columns.Contains(column) ? eddRow[column] : infoRow["place_code"];
		}

		public static DataRow[] GetFileRows(DataRow eddRow, DataRow infoRow, IFormatInfoFile files, FormatInfoEQEDD info, string placeType, string placeCode, string placeSubCode)
		{
			DataTable table = eddRow.Table.DataSet?.Tables[files.GetTableFile()];
			if (table == null)
				return new DataRow[0];
			return table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && Convert.ToString(r[placeType]) == Convert.ToString(infoRow["place_type"]) && Convert.ToString(r[placeCode]) == Convert.ToString(PlaceCode(eddRow, infoRow))
				&& (infoRow.IsNull("place_subcode") || Convert.ToString(r[placeSubCode]) == Convert.ToString(infoRow["place_subcode"]))).ToArray();
		}

		public static DataRow AddFileRow(DataRow eddRow, DataRow infoRow, IFormatInfoFile files, FormatInfoEQEDD info, string placeType, string placeCode, string placeSubCode)
		{
			DataTable table = eddRow.Table.DataSet.Tables[files.GetTableFile()];
			DataRow row = table.NewRow();
			row[placeType] = infoRow["place_type"];
			row[placeCode] = PlaceCode(eddRow, infoRow);
			row[placeSubCode] = infoRow["place_subcode"];
			if (table.Columns.Contains(info.GetLocationColKey()) && eddRow.Table.Columns.Contains(info.GetLocationColKey()))
				row[info.GetLocationColKey()] = eddRow[info.GetLocationColKey()];
			table.Rows.Add(row);
			return row;
		}

		/// <summary>Each record that has files, with its file rows.</summary>
		public static Dictionary<DataRow, List<DataRow>> GetParentRowDictionary(EddFormatDefinition edd, FormatInfoEQEDD info)
		{
			Dictionary<DataRow, List<DataRow>> parents = new Dictionary<DataRow, List<DataRow>>();
			IFormatInfoFile files = info as IFormatInfoFile;
			if (files == null || info.Format == null)
				return parents;
			foreach (DataTable table in edd.Tables.Cast<DataTable>().Where(t => t.TableName != files.GetTableFile()))
				foreach (DataRow infoRow in info.Format.Config.GetFileAttachementInfo(table.TableName))
					foreach (DataRow row in table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted))
					{
						DataRow eddRow = row, fileInfo = infoRow;
						DataRow[] rows = files.GetFileRows(ref eddRow, ref fileInfo);
						if (rows.Length > 0)
							parents[row] = rows.ToList();
					}
			return parents;
		}

		/// <summary>Deletes the files of records that were deleted.</summary>
		public static void DeleteOrhpanFileRows(Dictionary<DataRow, List<DataRow>> parents)
		{
			foreach (KeyValuePair<DataRow, List<DataRow>> parent in parents.Where(p => p.Key.RowState == DataRowState.Deleted || p.Key.RowState == DataRowState.Detached))
				foreach (DataRow file in parent.Value.Where(f => f.RowState != DataRowState.Deleted && f.RowState != DataRowState.Detached))
					file.Delete();
		}
	}

	public partial class Task
	{
		private static IEnumerable<DataRow> TaskRows(EddFormatDefinition edd, FormatInfoEQEDD info) =>
			edd.Tables.Cast<DataTable>().Where(t => t.Columns.Contains(info.GetTaskCodeKey())).SelectMany(t => t.Rows.Cast<DataRow>()).Where(r => r.RowState != DataRowState.Deleted && r.RowState != DataRowState.Detached).ToList();

		/// <summary>Deletes the rows of this task from every table with a task column.</summary>
		public void DeleteTaskData(EddFormatDefinition edd, FormatInfoEQEDD info)
		{
			foreach (DataRow row in TaskRows(edd, info).Where(r => Convert.ToString(r[info.GetTaskCodeKey()]) == TaskCode))
				row.Delete();
		}

		/// <summary>Deletes the rows of the tasks not kept (rows without a task stay).</summary>
		public static void DeleteOtherTaskRows(List<Task> keep, EddFormatDefinition edd, FormatInfoEQEDD info)
		{
			HashSet<string> codes = new HashSet<string>(keep.Select(t => t.TaskCode));
			foreach (DataRow row in TaskRows(edd, info).Where(r => !r.IsNull(info.GetTaskCodeKey()) && !codes.Contains(Convert.ToString(r[info.GetTaskCodeKey()]))))
				row.Delete();
		}
	}
}

namespace SyreRa.EDGE.Helpers
{
	public static partial class EdpHelper
	{
		/// <summary>Deletes the rows of tables without a task column whose location no longer has any task row.</summary>
		public static void DeleteUnrelatedNonTaskRows(EddFormatDefinition edd, FormatInfoEQEDD info)
		{
			string location = info.GetLocationColKey(), task = info.GetTaskCodeKey();
			HashSet<string> used = new HashSet<string>(edd.Tables.Cast<DataTable>().Where(t => t.Columns.Contains(task) && t.Columns.Contains(location))
				.SelectMany(t => t.Rows.Cast<DataRow>()).Where(r => r.RowState != DataRowState.Deleted).Select(r => Convert.ToString(r[location])));
			foreach (DataTable table in edd.Tables.Cast<DataTable>().Where(t => !t.Columns.Contains(task) && t.Columns.Contains(location)))
				foreach (DataRow row in table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && !r.IsNull(location) && !used.Contains(Convert.ToString(r[location]))).ToList())
					row.Delete();
		}
	}
}

namespace SyreRa.EDGE.Forms
{
	public static partial class PhotoManager
	{
		public static string CleanFileName(string name) => string.Concat(name.Select(c => Path.GetInvalidFileNameChars().Contains(c) ? '_' : c));

		/// <summary>The file rows of a record for each of its file settings.</summary>
		public static DataRow[] GetFileRows(Format format, DataRow eddRow, DataRow[] infoRows)
		{
			IFormatInfoFile files = format.FormatInfo as IFormatInfoFile;
			List<DataRow> rows = new List<DataRow>();
			foreach (DataRow info in infoRows ?? new DataRow[0])
			{
				DataRow row = eddRow, infoRow = info;
				rows.AddRange(files.GetFileRows(ref row, ref infoRow));
			}
			return rows.ToArray();
		}
	}

	/// <summary>What to submit: chosen chains of custody, locations or tasks.</summary>
	public partial class SignSubmitPrepare : Form
	{
		private readonly RadioButton _cocs = new RadioButton { Text = "Chains of custody", Dock = DockStyle.Top };
		private readonly RadioButton _locations = new RadioButton { Text = Main.GetInstance().GetCaption(FormatConfig.CustomCaption.Location) + "s", Dock = DockStyle.Top };
		private readonly RadioButton _tasks = new RadioButton { Text = Main.GetInstance().GetCaption(FormatConfig.CustomCaption.Task) + "s", Dock = DockStyle.Top, Checked = true };
		private readonly CheckBox _reportable = new CheckBox { Text = "Mark the most recent results reportable", Dock = DockStyle.Bottom };
		private readonly CheckedListBox _list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
		private readonly FormatInfoEQEDD _info;

		public SignSubmitPrepare(FormatInfoEQEDD info)
		{
			_info = info;
			Text = "Sign and submit";
			Width = 400;
			Height = 400;
			Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.AddRange(new Control[] { _list, _tasks, _locations, _cocs, _reportable, ok });
			foreach (RadioButton button in new[] { _cocs, _locations, _tasks })
				button.CheckedChanged += (s, e) => FillList();
			AcceptButton = ok;
			FillList();
		}

		private void FillList()
		{
			_list.Items.Clear();
			EddFormatDefinition edd = _info.Format.Edd;
			if (_tasks.Checked)
				_list.Items.AddRange(AllTasks.Cast<object>().ToArray());
			else
			{
				DataTable table = edd.Tables[_cocs.Checked ? FormatInfoEQEDD.TABLE_SampleCOCSPM : _info.GetLocationTableKey()];
				if (table != null)
					_list.Items.AddRange(new DataView(table).Cast<object>().ToArray());
				_list.DisplayMember = _cocs.Checked ? "chain_of_custody" : _info.GetLocationColKey();
			}
		}

		public bool LoadEDP { get; set; }

		public bool MarkRecentResultsReportable => _reportable.Checked;

		public string getChoice() => _cocs.Checked ? "SelectCoc" : _locations.Checked ? "SelectLocation" : "SelectTask";

		public List<DataRowView> FilteredCocs => _cocs.Checked ? _list.CheckedItems.OfType<DataRowView>().ToList() : new List<DataRowView>();

		public List<DataRowView> FilteredLocations => _locations.Checked ? _list.CheckedItems.OfType<DataRowView>().ToList() : new List<DataRowView>();

		public List<Task> AllTasks => _info.GetTasks(true);

		public List<Task> FilteredTasks => _list.CheckedItems.OfType<Task>().ToList();
	}

	/// <summary>Stand-in for the host's geology classification wizard: the user describes the material; the description is the result.</summary>
	public partial class GeoWizard : Form
	{
		private readonly TextBox _description = new TextBox { Dock = DockStyle.Fill, Multiline = true };

		public GeoWizard(DataRow row, Format format, FormatInfoEQEDD info)
		{
			Text = "Classification";
			Width = 400;
			Height = 200;
			Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.Add(_description);
			Controls.Add(ok);
			AcceptButton = ok;
			_description.Text = row.Table.Columns.Contains("Classifications") ? Convert.ToString(row["Classifications"]) : string.Empty;
		}

		public string GetDescription() => _description.Text;
	}
}
