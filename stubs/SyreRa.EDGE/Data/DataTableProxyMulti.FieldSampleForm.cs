// Stand-in for the host's proxy of EDD tables (SyreRa.EDGE.Data.DataTableProxyMulti) as the field sample form uses it:
// the mapping of an EDD column, the columns copied from sample to result, the unit of an analyte's results, a grid
// column's drop-down from the EDD column's lookup or enumeration.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDP;

namespace SyreRa.EDGE.Data
{
	public partial class DataTableProxyMulti
	{
		public partial class Mapping
		{
			public static Mapping FindByEddColumn(string eddColumnName, ref List<Mapping> mappings)
			{
				return mappings?.FirstOrDefault(m => string.Equals(m.EddColumnName, eddColumnName, StringComparison.OrdinalIgnoreCase));
			}
		}

		/// <summary>Set while another proxy on the same result table is being edited.</summary>
		public bool IgnoreEddTableEventsDetail_External { get; set; }

		public List<string> GetColumnCopyMasterToDetail() => GetCopyMasterToDetail();

		/// <summary>Sets the unit of the shown samples' results of the analyte (of the group and fraction, where given).</summary>
		public void SetRowUnit(string analyte, string group, string fraction, string unit)
		{
			foreach (DataRow row in ResultRowsOfSamples().Where(r => r[EddField_FieldParameter].ToString() == analyte
				&& (string.IsNullOrEmpty(group) || r[COLUMN_GROUP].ToString() == group)
				&& (string.IsNullOrEmpty(fraction) || !r.Table.Columns.Contains("fraction") || r["fraction"].ToString() == fraction)).ToList())
			{
				if (row.Table.Columns.Contains("result_unit"))
					row["result_unit"] = unit;
			}
		}

		/// <summary>The grid column's drop-down lists the lookup's keys (the filters apply when the list drops down, which this grid does not raise).</summary>
		public static void UpdateEddColumnFromConfigurationLookup(EddColumn eddColumn, UltraGridColumn column, Form form, object dropDown, string foreignFilter, string relatedFilter)
		{
			ValueList list = new ValueList();
			foreach (DataRowView row in eddColumn.Lookup)
				list.ValueListItems.Add(row[eddColumn.Lookup.Sort]);
			column.ValueList = list;
		}

		public static void UpdateEddColumnFromConfigurationEnumeration(EddColumn eddColumn, UltraGridColumn column)
		{
			ValueList list = new ValueList();
			foreach (string value in eddColumn.Enumeration.Cast<string>())
				list.ValueListItems.Add(value);
			column.ValueList = list;
		}
	}
}
