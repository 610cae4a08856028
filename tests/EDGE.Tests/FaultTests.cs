/*
 * Checks edge cases of the 002 tabs against the EDD and main window that HostFixture opens before
 * every test. It covers tasks read from Task_v1, rows sent to the water level tab, the well
 * construction tab without a single well, and the field samples tab with its child tabs and Lite
 * export. Each test seeds or selects rows and drives a tab through its toolbar, grid or location
 * chooser. It then asserts on table rows, control state or the messages the fixture captured.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;

namespace EDGE.Tests
{
	/// <summary>The rules and branches the jobs of the 002 tabs rest on.</summary>
	[TestFixture]
	public class FaultTests : HostFixture
	{
		/// <summary>
		/// Grid cells are keyed master|table|column; here the table is always FieldSample_v1.
		/// </summary>
		private static string Key(string column) => "master|FieldSample_v1|" + column;

		/// <summary>
		/// Each case adds a row with the given code (null gives T1) and description beside the
		/// EDD's T2 Annual and T1 Quarterly, plus a row with no code; e.g. the first case adds a
		/// second T1, Again, and still expects T1, T2 with T1 described as Quarterly.
		/// </summary>
		[TestCase(null, "Again", new[] { "T1", "T2" }, "Quarterly", TestName = "GetTasks_DuplicateCodeKeepsTheFirstRow")]
		[TestCase("#T3", "Comment", new[] { "T1", "T2" }, "Quarterly", TestName = "GetTasks_CommentRowIsNoTask")]
		[TestCase("T0", "Early", new[] { "T0", "T1", "T2" }, "Quarterly", TestName = "GetTasks_SortedByCode")]
		public void GetTasks(string code, string description, string[] expected, string firstT1Description)
		{
			DataTable table = Table("Task_v1");
			foreach (object[] values in new[] { new object[] { code ?? "T1", description }, new object[] { null, "No code" } })
			{
				DataRow row = table.NewRow();
				// The code is stored without its leading #, while the # form goes into the table's
				// first column, so the comment case differs from a plain task T3 only there.
				row["task_code"] = ((string)values[0])?.TrimStart('#');
				if (((string)values[0])?.StartsWith("#") == true)
					row[0] = values[0];
				row["task_desc"] = values[1];
				table.Rows.Add(row);
			}
			List<Task> tasks = ((FormatInfoEQEDD)Main.GetFormat().FormatInfo).GetTasks(true);
			// Is.EqualTo compares order, so the third case proves T0 comes before T1 and T2
			// although the EDD lists T2 first; the codeless row never appears.
			Assert.That(tasks.Select(t => t.TaskCode), Is.EqualTo(expected));
			Assert.That(tasks.Single(t => t.TaskCode == "T1").Description, Is.EqualTo(firstT1Description));
		}

		[Test]
		public void WaterLevel_RowsFromAnotherTabAreRefused()
		{
			IReceiverDataRow waterLevel = (IReceiverDataRow)Tab("TabActivitySPM_WaterLevel");
			object sender = Tab("TabInspection");
			List<DataRow> samples = Table("FieldSample_v1").Rows.Cast<DataRow>().ToList();
			// TabInspection is refused as a sender: ReceiveRows returns false, one message is
			// shown and WaterLevel_v1 keeps only its EDD row.
			Assert.That(waterLevel.ReceiveRows(ref sender, ref samples), Is.False);
			Assert.That(Messages, Has.Count.EqualTo(1));
			Assert.That(Table("WaterLevel_v1").Rows.Count, Is.EqualTo(1));
		}

		/// <summary>
		/// MW-2 has no Well_v1 row in the EDD, so the second case shows its code as the caption;
		/// both cases expect the top-of-seal input disabled.
		/// </summary>
		[TestCase("MW-1,MW-2", "Multi Location Selected", TestName = "WellConstruction_SeveralLocationsDisableTheDiagram")]
		[TestCase("MW-2", "MW-2", TestName = "WellConstruction_LocationWithoutWellDisablesTheInputs")]
		public void WellConstruction_NoSingleWell(string locations, string caption)
		{
			Form tab = Show<Form>("TabWellConstruction");
			SelectLocations(locations.Split(','));
			Assert.That(Find<UltraTextEditor>(tab, "txtTopOfSeal").Enabled, Is.False);
			Assert.That(Field<UltraToolbarsManager>(tab, "_ultraToolbarsManager").Tools["locationInfo"].SharedProps.Caption, Is.EqualTo(caption));
		}

		[Test]
		public void WellConstruction_PasteOntoSeveralLocationsPastesNothing()
		{
			Form tab = Show<Form>("TabWellConstruction");
			var tools = Field<UltraToolbarsManager>(tab, "_ultraToolbarsManager");
			SelectLocations("MW-1");
			// MW-1 is copied alone, and the paste is made with MW-2 and MW-1 selected; MW-2 must
			// not receive any WellConstruction_v1 row.
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Copy"]));
			SelectLocations("MW-2", "MW-1");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Paste"]));
			Assert.That(Rows(Table("WellConstruction_v1"), "sys_loc_code = 'MW-2'"), Is.Empty);
		}

		[Test]
		public void WellConstruction_SumpTakesItsDepthsFromTheClientsScreenAndEndCapRows()
		{
			// The EDD's SCREEN row at MW-1 ends at 30 and this END CAP starts at 31, so the sump
			// made when a type is picked runs from 30 to 31 with material PVC.
			DataRow endCap = Table("WellConstruction_v1").Rows.Add("MW-1");
			endCap["segment_type"] = "END CAP";
			endCap["start_depth"] = "31";
			Form tab = Show<Form>("TabWellConstruction");
			SelectLocations("MW-1");
			Find<UltraComboEditor>(tab, "cbSumpType").Text = "PVC";
			DataRow sump = Rows(Table("WellConstruction_v1"), "segment_type = 'SUMP'").Single();
			Assert.That(new[] { sump["start_depth"], sump["end_depth"], sump["material_type_code"] }, Is.EqualTo(new object[] { "30", "31", "PVC" }));
		}

		[Test]
		public void FieldSamples_ChildTabsFollowTheSelectedSampleAndCanBeHidden()
		{
			Form tab = Show<Form>("TabFieldSamples");
			UltraGrid samples = Find<UltraGrid>(tab, "gridSamples");
			ucFieldChemistry results = Find<ucFieldChemistry>(tab, "ucFieldChemistry");
			Select(samples, r => r.Cells[Key("sys_sample_code")].Text == "S2");
			// S2 has no FieldResults_v1 row and S1 has the pH row, so the results count is 0 and
			// then 1 as the selection moves.
			Assert.That(results.GetRowCount(), Is.EqualTo(0));
			Select(samples, r => r.Cells[Key("sys_sample_code")].Text == "S1");
			Assert.That(results.GetRowCount(), Is.EqualTo(1));

			UltraToolbarsManager tools = Field<UltraToolbarsManager>(tab, "ToolBarManager");
			// showFR hides the first child tab but keeps its page, and the tab stores the setting
			// as the string False.
			tools.Click(tools.Tools["showFR"]);
			UltraTabControl children = Find<UltraTabControl>(tab, "UltraTabControl1");
			Assert.That(children.Tabs[0].Visible, Is.False);
			Assert.That(children.TabPages.Count, Is.EqualTo(3));
			Assert.That(Main.GetValueForFormatTab(tab, "showFR", null), Is.EqualTo("False"));
		}

		[Test]
		public void FieldSamples_ExportToLiteAddsTheSampleWithItsResultsAndPurgeRows()
		{
			Form tab = Show<Form>("TabFieldSamples");
			Select(Find<UltraGrid>(tab, "gridSamples"), r => r.Cells[Key("sys_sample_code")].Text == "S1");
			LiteManager lite = new LiteManager();
			ITabExporterLite exporter = (ITabExporterLite)tab;
			// Export is enabled on a new LiteManager before items are added; the single form for
			// MW-1 has three groups of one row each, the third being S1's WaterLevel_Purge row.
			exporter.EnableExportToLite(lite, true);
			exporter.Handler_Form_LiteToolbar_AddItemsToExport(tab);
			LiteForm form = lite.GetExport().Single();
			Assert.That(form.Location, Is.EqualTo("MW-1"));
			Assert.That(form.GetGroups().Select(g => g.Rows.Count), Is.EqualTo(new[] { 1, 1, 1 }));
			Assert.That(form.GetGroups()[2].Rows.Single().Table.TableName, Is.EqualTo("WaterLevel_Purge"));
		}
	}
}
