/*
 * Drives the chain-of-custody container control on a real shown form and checks both its grid and
 * the bottle table it edits. A dataset is built with sample, field-sample and bottle tables, plus
 * reference tables for containers and preservatives. The control is initialised with a "#" prefix
 * and pointed at chain COC1. Edits go through the DataGridView inside the grid, as a user's would:
 * pick a code for a new container, raise one count and zero another. The bottle table and the
 * filtered grid rows are then compared as joined strings.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Extra.COC;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class COCContainerControlTests
	{
		/// <summary>
		/// Adds a table of string columns from the comma list, then one row per array. A row
		/// shorter than the column list leaves the remaining fields DBNull, as in the
		/// FieldSample_v1 rows.
		/// </summary>
		private static DataTable Table(DataSet set, string name, string columns, params object[][] rows)
		{
			DataTable table = set.Tables.Add(name);
			foreach (string c in columns.Split(','))
			{
				table.Columns.Add(c);
			}
			foreach (object[] r in rows)
			{
				table.Rows.Add(r);
			}
			return table;
		}

		private static string Bottles(DataTable bottles)
		{
			// Joins each bottle row's six fields with commas and the rows with semicolons, in
			// table order, so one string comparison checks code, count, chain, description and id
			// together.
			return string.Join(";", bottles.Rows.Cast<DataRow>().Select(r => string.Join(",", r["sys_sample_code"], r["container_code"], r["nbofCont"], r["chain_of_custody"], r["container_desc"], r["container_id"])));
		}

		private static string Kind(UltraGridRow row)
		{
			// row_type values 0, 1 and 2 map to Sample, Container and NewContainer; any other
			// value throws IndexOutOfRangeException.
			return new[] { "Sample", "Container", "NewContainer" }[System.Convert.ToInt32(row.Cells["row_type"].Value)];
		}

		private static UltraGridRow Row(UltraGrid grid, string sample, string rowType, string code = null)
		{
			// Returns the first grid row matching the sample and kind, and also the container code
			// when one is given; throws if none matches.
			return grid.Rows.Cast<UltraGridRow>().First(r => r.Cells["sample_id"].Value.Equals(sample) && Kind(r) == rowType && (code == null || r.Cells["container_code"].Value.Equals(code)));
		}

		/// <summary>Edits a cell as a user does: selects it, types or picks the text in its editor and leaves it.</summary>
		private static void Edit(UltraGrid grid, UltraGridRow row, string key, string text)
		{
			// Single throws unless the grid holds exactly one DataGridView child, which is where
			// the cell editors live.
			DataGridView view = grid.Controls.OfType<DataGridView>().Single();
			Application.DoEvents();
			// Each view row carries its grid row in Tag, and that is how the target row is found.
			view.CurrentCell = view[key, view.Rows.Cast<DataGridViewRow>().First(v => v.Tag == row).Index];
			view.BeginEdit(true);
			ComboBox combo = view.EditingControl as ComboBox;
			if (combo != null)
			{
				// A combo editor takes the choice by index. IndexOf returns -1 for text not in the
				// list, which clears the selection.
				combo.SelectedIndex = combo.Items.IndexOf(text);
			}
			else
			{
				view.EditingControl.Text = text;
			}
			// EndEdit commits the value. The DoEvents after it lets the control's change handling
			// run before the next edit looks up rows.
			view.EndEdit();
			Application.DoEvents();
		}

		[Test]
		public void EditContainersOfChainOfCustody()
		{
			var edd = new EddFormatDefinition();
			// S1 wants 3 containers and S2 wants 1. #S3 starts with the prefix passed to
			// Initialise, and S4 belongs to COC2; neither shows in the expected grid rows.
			Table(edd, "SampleCOCSPM_v1", "chain_of_custody,sys_sample_code,method_analyte_group_code,number_of_containers,spm_contract_mag_id,edge_parent_rowid",
				new object[] { "COC1", "S1", "MAG1", "3", "11", "1" }, new object[] { "COC1", "S2", "MAG1", "1", "12", "2" }, new object[] { "COC1", "#S3", "MAG1", "1", "13", "3" },
				new object[] { "COC2", "S4", "MAG1", "1", "14", "4" });
			Table(edd, "FieldSample_v1", "edge_rowid,spm_sample_id,sys_sample_code,sampler,sys_loc_code,sample_type_code,sample_matrix_code,sample_date",
				new object[] { "1", null, "S1" }, new object[] { "2", null, "S2" });
			// S1 starts with two bottle rows: 2 of 250HDPE (id 5) and 1 of 40VOA (id 6).
			DataTable bottles = Table(edd, "ContractMagSPM_Bottles", "sys_sample_code,method_analyte_group_code,chain_of_custody,spm_contract_mag_id,sample_id,container_code,nbofCont,container_desc,MAG,barcode,filtered,preserv,container_id",
				new object[] { "S1", "MAG1", "COC1", "11", null, "250HDPE", "2", "250 mL HDPE", "MAG1", null, "N", null, "5" },
				new object[] { "S1", "MAG1", "COC1", "11", null, "40VOA", "1", "40 mL VOA", "MAG1", null, "N", null, "6" });
			var rvf = new DataSet();
			// Container reference rows. Picking 1LAG takes its number_of_containers 3, remark "1 L
			// amber glass" and id 7 into the new bottle row.
			Table(rvf, "rt_spm_container", "container_code,remark,number_of_containers,rt_spm_container_id",
				new object[] { "250HDPE", "250 mL HDPE", "1", "5" }, new object[] { "40VOA", "40 mL VOA", "2", "6" }, new object[] { "1LAG", "1 L amber glass", "3", "7" });
			Table(rvf, "rt_preservative", "preservative,preservative_desc", new object[] { "HNO3", "Nitric acid" });

			var control = new COCContainerControl { Dock = DockStyle.Fill };
			var form = new Form { Width = 1200, Height = 600 };
			form.Controls.Add(control);
			form.Show();
			UltraGrid grid = (UltraGrid)typeof(COCContainerControl).GetField("ultraGrid1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);
			// Turns off the delete confirmation so any row removal during the edits does not wait
			// on a modal prompt.
			grid.BeforeRowsDeleted += (s, e) => e.DisplayPromptMsg = false;
			control.COC_Id = "";
			control.Initialise(edd, rvf, "#");
			// Setting COC1 after Initialise selects the chain whose samples fill the grid.
			control.COC_Id = "COC1";

			// Each sample shows a header row, one row per existing bottle and one NewContainer row
			// for adding a code.
			CollectionAssert.AreEqual(new[] { "S1 Sample", "S1 Container", "S1 Container", "S1 NewContainer", "S2 Sample", "S2 NewContainer" },
				grid.Rows.Cast<UltraGridRow>().Select(r => r.Cells["sample_id"].Value + " " + Kind(r)));

			Edit(grid, Row(grid, "S2", "NewContainer"), "container_code", "1LAG");
			Edit(grid, Row(grid, "S1", "Container", "250HDPE"), "container_total", "5");
			Edit(grid, Row(grid, "S1", "Container", "40VOA"), "container_total", "0");
			// After the edits, 250HDPE has count 5 and the 40VOA row is gone now that its count is
			// 0. S2 has a new 1LAG row with count 3, its description and id 7.
			Assert.AreEqual("S1,250HDPE,5,COC1,250 mL HDPE,5;S2,1LAG,3,COC1,1 L amber glass,7", Bottles(bottles));

			// Filtered to S1, the sample row still totals 3, S1's number_of_containers. The
			// 250HDPE row shows 5 and the NewContainer row an empty total.
			control.FilterSamples(new List<string> { "S1" });
			CollectionAssert.AreEqual(new[] { "S1 Sample 3", "S1 Container 5", "S1 NewContainer " },
				grid.Rows.Cast<UltraGridRow>().Select(r => r.Cells["sample_id"].Value + " " + Kind(r) + " " + r.Cells[Kind(r) == "Sample" ? "sample_container_total" : "container_total"].Value));
			form.Close();
		}
	}
}
