// Stand-in for the host's base of a format's information object (SyreRa.EDGE.FormatInfoEQEDD): the key tables and
// columns of the EQEDD field formats, the tab order, the tasks, and the host's parts of preparing an EDD for signing.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class FormatInfoEQEDD : IFormatInfo
	{
		public const string TABLE_FieldSamples = "FieldSample_v1";
		public const string TABLE_FieldResults = "FieldResults_v1";
		public const string TABLE_Location = "Location_v1";
		public const string TABLE_Well = "Well_v1";
		public const string TABLE_WellConstruction = "WellConstruction_v1";
		public const string TABLE_WaterLevel = "WaterLevel_v1";
		public const string TABLE_Purge = "WaterLevel_Purge";
		public const string Table_Inspection = "LocationParameter_v1";
		public const string TABLE_ContractMagSPM = "SampleSPM_v1";
		public const string TABLE_Task = "Task_v1";
		public const string TABLE_TaskSPM = "TaskSPM_v1";
		public const string TABLE_COC = "COC_v1";
		public const string TABLE_Lithology = "Lithology_v1";
		public const string FIELD_LocationNameKey = "loc_name";
		public const string FIELD_LocationColKey = "sys_loc_code";
		public const string FIELD_FieldSampleCode = "sys_sample_code";
		public const string FIELD_TaskCode = "task_code";
		public const string ACTIVITY_Purge = "purge";
		public const string ACTIVITY_WaterLevel = "water_level";
		public const string EDGE_rowID = "EDGE_rowID";
		public const string EDGE_parent_rowID = "EDGE_parent_rowID";

		/// <summary>The open format; the host sets it when it opens the format.</summary>
		public Format Format { get; set; }

		public virtual string GetTaskCodeKey() => FIELD_TaskCode;

		public virtual string GetSPMTaskColKey() => FIELD_TaskCode;

		public virtual string GetLocationTableKey() => TABLE_Location;

		public virtual string GetLocationColKey() => FIELD_LocationColKey;

		public virtual string GetLocationName() => FIELD_LocationNameKey;

		/// <summary>The tabs that get a fixed position, in order; the others follow.</summary>
		public virtual string[] GetTabOrder()
		{
			return new string[0];
		}

		/// <summary>One task per task code of the task table.</summary>
		public virtual List<Task> GetTasks(bool includeSpmTasks)
		{
			List<Task> tasks = new List<Task>();
			DataTable table = Format?.Edd.Tables[TABLE_Task];
			if (table == null)
				return tasks;
			foreach (DataRow row in table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && !r.IsNull(GetTaskCodeKey())))
			{
				if (!tasks.Any(t => t.TaskCode == row[GetTaskCodeKey()].ToString()))
					tasks.Add(new Task(row, this) { TaskCode = row[GetTaskCodeKey()].ToString() });
			}
			return tasks;
		}

		public virtual void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
		{
			Format = e.Format;
		}

		/// <summary>The table whose name is the tab name.</summary>
		protected DataTable GetTableForTabName(string tabName)
		{
			return Format.Edd.Tables.Contains(tabName) ? Format.Edd.Tables[tabName] : null;
		}
	}
}
