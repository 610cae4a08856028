// Stand-in for the host's helpers the format's tabs call (SyreRa.EDGE.Helpers.*): grid selection, filter literals,
// controls of a form and reference-value look-ups.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDP;

namespace SyreRa.EDGE.Helpers
{
	/// <summary>Passes on a grid's selection changes once per change.</summary>
	public partial class UltraGridHelper_SelectionReducer
	{
		public UltraGridHelper_SelectionReducer(UltraGrid grid)
		{
			grid.AfterSelectChange += (s, e) => AfterSelectChange?.Invoke(s, e);
		}

		public event AfterSelectChangeEventHandler AfterSelectChange;
	}

	public static partial class UltraGridHelper
	{
		public static List<UltraGridRow> GetSelectedRowsUltra(UltraGrid grid) => grid.Selected.Rows.Where(r => !r.HiddenResolved).ToList();
	}

	public static partial class DataRowHelper
	{
		/// <summary>The comparison of a filter expression for the value: "IS NULL" for an empty value, else "= 'value'".</summary>
		public static string GetEqualsString(string value)
		{
			return string.IsNullOrEmpty(value) ? "IS NULL" : "= '" + value.Replace("'", "''") + "'";
		}
	}

	public static partial class ControlHelper
	{
		/// <summary>The control's children, all levels down.</summary>
		public static List<Control> GetControls(Control control)
		{
			List<Control> controls = new List<Control>();
			foreach (Control child in control.Controls)
			{
				controls.Add(child);
				controls.AddRange(GetControls(child));
			}
			return controls;
		}
	}

	public static partial class EdpHelper
	{
		/// <summary>The internal value the reference values remap the external value to (the value itself without a remap).</summary>
		public static string GetRemapInternal(string remapCode, string externalField, string externalValue, DataSet package)
		{
			DataTable remap = package?.Tables["rt_remap_detail"];
			DataRow found = remap?.Rows.Cast<DataRow>().FirstOrDefault(r => Convert.ToString(r["remap_code"]) == remapCode && Convert.ToString(r["external_field"]) == externalField && string.Equals(Convert.ToString(r["external_value"]), externalValue, StringComparison.OrdinalIgnoreCase));
			return found == null ? externalValue : Convert.ToString(found["internal_value"]);
		}

		public static bool IsCommentRow(EddFormatDefinition edd, DataRow row)
		{
			return (row.Table as EddTable)?.IsCommentRow(row) ?? false;
		}
	}
}
