/*
 * Drives the host's main form through the tabs of the loaded format and checks the EDD tables and
 * controls after each user-like action. Each test opens a tab, changes a control, grid cell, menu
 * entry or toolbar tool, then reads tables back by name with row filters. The expected values
 * assume the same starting data in every test: samples S1 and S2, locations MW-1 and MW-2, and
 * tasks T1 and T2.
 */
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.BaseForms.Forms;
using SyreRa.EDGE.GenericForms;

namespace EDGE.Tests
{
	/// <summary>The jobs of the 002 format's tabs in the host, one test each.</summary>
	[TestFixture]
	public class JobTests : HostFixture
	{
		/// <summary>
		/// Builds the key the grids give their cells, so Key("FieldSample_v1", "sys_loc_code") is
		/// "master|FieldSample_v1|sys_loc_code"; the cell lookups below depend on this form.
		/// </summary>
		private static string Key(string table, string column) => "master|" + table + "|" + column;

		[Test]
		public void OpenFormatAndEdd_TabsInFormatOrderAndTasksFromFormatInfo()
		{
			// Only the first three tabs are held to a fixed order; the two SPM tabs only have to
			// be present somewhere in the list.
			Assert.That(Main.GetTabs().Take(3).Select(t => t.Name), Is.EqualTo(new[] { "TabWellConstruction", "TabInspection", "TabFieldSamples" }));
			Assert.That(Main.GetTabs().Select(t => t.Name), Does.Contain("TabActivitySPM_WaterLevel").And.Contain("TabActivitySPM_Purge"));
			// The task codes must come out exactly as T1 then T2, in this order.
			Assert.That(Main.GetTaskChooser().GetTasks().Select(t => t.TaskCode), Is.EqualTo(new[] { "T1", "T2" }));
			Assert.That(Main.GetTabs().All(t => t.Enabled), Is.True);
		}

		[Test]
		public void FieldSamples_LocationEditGoesToPurgeRows_DeleteTakesBottles_AddLinesForSelectedSamples()
		{
			Form tab = Show<Form>("TabFieldSamples");
			UltraGrid samples = Find<UltraGrid>(tab, "gridSamples");
			// The two starting samples, S1 and S2.
			Assert.That(samples.Rows.Count, Is.EqualTo(2));

			// Changing the location on S1's row is expected to reach the purge table as well, not
			// only FieldSample_v1.
			Edit(samples, r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1", Key("FieldSample_v1", "sys_loc_code"), "MW-2");
			Assert.That(Rows(Table("WaterLevel_Purge"), "sys_sample_code = 'S1'").Single()["sys_loc_code"], Is.EqualTo("MW-2"));

			// Add Line on the second grid menu is expected to create one purge row for the
			// selected sample S2, carrying its task code T2.
			Select(samples, r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S2");
			Find<ucGridMenu>(tab, "UcGridMenu2").Run(ucGridMenu.GridMenuActions.AddLine);
			Assert.That(Rows(Table("WaterLevel_Purge"), "sys_sample_code = 'S2'").Single()["task_code"], Is.EqualTo("T2"));

			// Deleting S1 through the form's menu is expected to remove the sample and leave no
			// bottle rows behind.
			Select(samples, r => r.Cells[Key("FieldSample_v1", "sys_sample_code")].Text == "S1");
			((BaseFormMenu)tab).Execute(BaseFormMenu.MenuActions.DelRecord);
			Assert.That(Rows(Table("FieldSample_v1"), "sys_sample_code = 'S1'"), Is.Empty);
			Assert.That(Table("ContractMagSPM_Bottles").Rows.Count, Is.EqualTo(0));
		}

		[Test]
		public void WellConstruction_DepthTypedForSelectedLocationCreatesItsSegmentRowWithDefaultUnit()
		{
			Form tab = Show<Form>("TabWellConstruction");
			SelectLocations("MW-1");
			// The default unit is set before the depth is typed, so the new segment row records
			// "m".
			Find<UltraComboEditor>(tab, "cbDefaultUnitDepth").Value = "m";
			// Typing a top-of-seal depth is expected to create the SEAL segment row for MW-1;
			// depths are stored as text, so the expected value is "5".
			Find<UltraTextEditor>(tab, "txtTopOfSeal").Text = "5";
			DataRow seal = Rows(Table("WellConstruction_v1"), "segment_type = 'SEAL'").Single();
			Assert.That(new[] { seal["sys_loc_code"], seal["start_depth"], seal["depth_unit"] }, Is.EqualTo(new object[] { "MW-1", "5", "m" }));
			// The screen top of 20 comes from MW-1's existing data.
			Assert.That(Find<UltraTextEditor>(tab, "txtTopOfScreen").Text, Is.EqualTo("20"));
			// The print snapshot for the first location row is expected to hold one stream.
			Assert.That(((IFormSnapshot)tab).GetStreamsToPrint(Table("Location_v1").Rows[0]).Count, Is.EqualTo(1));
		}

		[Test]
		public void WellConstruction_CopyPasteWellInstallationToAnotherLocation()
		{
			Form tab = Show<Form>("TabWellConstruction");
			// The toolbar manager is read from the tab's field so the Copy and Paste tools can be
			// clicked as a user would.
			var tools = Field<Infragistics.Win.UltraWinToolbars.UltraToolbarsManager>(tab, "_ultraToolbarsManager");
			SelectLocations("MW-1");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Copy"]));
			SelectLocations("MW-2");
			AnswerMessageBoxes(() => tools.Click(tools.Tools["Paste"]));
			// After pasting, MW-2 is expected to have one well row, the copied SCREEN segment and
			// the copied total depth of 30, which the bottom-of-screen box shows.
			Assert.That(Rows(Table("Well_v1"), "sys_loc_code = 'MW-2'").Length, Is.EqualTo(1));
			Assert.That(Rows(Table("WellConstruction_v1"), "sys_loc_code = 'MW-2'").Single()["segment_type"], Is.EqualTo("SCREEN"));
			Assert.That(Rows(Table("Location_v1"), "sys_loc_code = 'MW-2'").Single()["total_depth"], Is.EqualTo("30"));
			Assert.That(Find<UltraTextEditor>(tab, "txtBottomOfScreen").Text, Is.EqualTo("30"));
		}

		[Test]
		public void Inspection_FilterByActivityTypeAndAddRowsForSelectedLocations()
		{
			Form tab = Show<Form>("TabInspection");
			UltraGrid grid = Find<UltraGrid>(tab, "grid");
			UltraComboEditor activity = Find<UltraComboEditor>(tab, "ddlActivityType");
			// GAUGE matches no rows and INSPECT matches one, so the grid follows the activity
			// filter.
			activity.Value = "GAUGE";
			Assert.That(grid.Rows.Count, Is.EqualTo(0));
			activity.Value = "INSPECT";
			Assert.That(grid.Rows.Count, Is.EqualTo(1));
			SelectLocations("MW-1", "MW-2");
			((BaseFormMenu)tab).Execute(BaseFormMenu.MenuActions.AddRecord);
			Assert.That(Rows(Table("LocationParameter_v1"), "activity_type = 'INSPECT'").Select(r => r["sys_loc_code"]), Is.EquivalentTo(new[] { "MW-1", "MW-1", "MW-2" }));
			Assert.That(grid.Rows.Count, Is.EqualTo(3));
		}

		[Test]
		public void SpmTabs_ShowTheirRows_WaterLevelTakesRowsFromFieldSamples()
		{
			// Each SPM tab starts with one row in its proxy.
			Assert.That(Show<TabActivitySPM_Controller>("TabActivitySPM_Purge").GetProxy().Rows.Count, Is.EqualTo(1));
			TabActivitySPM_Controller waterLevel = Show<TabActivitySPM_Controller>("TabActivitySPM_WaterLevel");
			Assert.That(waterLevel.GetProxy().Rows.Count, Is.EqualTo(1));
			// The field samples tab acts as the sender; ReceiveRows takes it and the row list by
			// ref.
			object sender = Tab("TabFieldSamples");
			List<DataRow> samples = Rows(Table("FieldSample_v1"), "sys_sample_code = 'S2'").ToList();
			// Receiving S2 is expected to create a WaterLevel_v1 row for S2's location MW-2, which
			// raises the proxy's row count from 1 to 2.
			Assert.That(((IReceiverDataRow)waterLevel).ReceiveRows(ref sender, ref samples), Is.True);
			Assert.That(Rows(Table("WaterLevel_v1"), "sys_loc_code = 'MW-2'").Single()["sys_sample_code"], Is.EqualTo("S2"));
			Assert.That(waterLevel.GetProxy().Rows.Count, Is.EqualTo(2));
		}

		[Test]
		public void SaveEdd_WritesTheEditsAndReopeningShowsThem()
		{
			Form tab = Show<Form>("TabWellConstruction");
			SelectLocations("MW-1");
			Find<UltraTextEditor>(tab, "txtTopOfGrout").Text = "2";
			string file = Path.Combine(Dir, "saved.xml");
			// Saves, then reopens the same file, so the values checked next come from the file.
			Main.SaveEdd(file);
			Main.OpenEdd(file);
			// MW-1 is selected again so the tab shows that location after the reopen.
			SelectLocations("MW-1");
			Assert.That(Find<UltraTextEditor>(tab, "txtTopOfGrout").Text, Is.EqualTo("2"));
			// MW-1 is expected to have two segment rows: the screen that was already there and the
			// new grout row.
			Assert.That(Rows(Table("WellConstruction_v1"), "sys_loc_code = 'MW-1'").Length, Is.EqualTo(2));
		}
	}
}
