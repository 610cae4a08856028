/*
 * Tests that drive the custom forms through the host fixture and check what lands in the EDD
 * tables. The first fixture supplies its starting rows as XML in EddRows: a general op-check row
 * with one pH child, two water-level readings of task T1, one location parameter, and a facility
 * with one flow-meter parameter. Each test opens a form with Show, finds controls by name or by
 * walking the control tree with Descendants, edits or clicks as a user would, and then reads the
 * table rows or the grid back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using EDGE.CustomForms.Forms.Dialogs;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;

namespace EDGE.CustomForms.Tests
{
    /// <summary>Faults in the forms' own code, each tried through the host as a user would.</summary>
    [TestFixture]
    public class CodeFaultsTests : HostFixture
    {
        /// <summary>
        /// Each element name is a table and its children are its columns. The single pH row points
        /// to G1 through EDGE_parent_rowID and is the one row the op-checks test expects in its
        /// grid. MW-1 and MW-2 share a date and task, so the water-level test can see one header
        /// edit reach both readings.
        /// </summary>
        protected override string EddRows => @"
  <Op_Check_General><EDGE_rowID>G1</EDGE_rowID><multiparameter_id>M1</multiparameter_id></Op_Check_General>
  <Op_Check_PH_ORP_COND><EDGE_parent_rowID>G1</EDGE_parent_rowID><Field>pH</Field></Op_Check_PH_ORP_COND>
  <WaterLevel_v1><sys_loc_code>MW-1</sys_loc_code><task_code>T1</task_code><measurement_date>2024-05-01 09:00:00</measurement_date><water_level_depth>12.5</water_level_depth></WaterLevel_v1>
  <WaterLevel_v1><sys_loc_code>MW-2</sys_loc_code><task_code>T1</task_code><measurement_date>2024-05-01 09:00:00</measurement_date><water_level_depth>13.0</water_level_depth></WaterLevel_v1>
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><parameter_code>PH</parameter_code><measurement_date>2024-05-01 09:00:00</measurement_date><parameter_value>7.1</parameter_value></LocationParameter_v1>
  <Facility_ReadOnly><facility_code>FAC1</facility_code></Facility_ReadOnly>
  <Facility_Parameter><param_code>FLOW_METER</param_code><activity_type>FLOW_METER</activity_type><task_code>T1</task_code><measurement_date>2024-05-01 09:00:00</measurement_date><param_value>1234</param_value><facility_code>FAC1</facility_code></Facility_Parameter>
";

        /// <summary>
        /// Depth first, parent before its children: a panel P holding a text box T yields P, then
        /// T, then the next top-level control. Nested user controls are searched too, which is how
        /// sections and proxies inside them are found.
        /// </summary>
        private static IEnumerable<Control> Descendants(Control control) => control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));

        /// <summary>
        /// Single throws when no ProxyControl under parent maps to the field, or when more than one
        /// does. The result is the form control the proxy stands for, the one the user types in.
        /// </summary>
        private static Control Proxy(Control parent, string field) => Descendants(parent).OfType<ProxyControl>().Single(p => p.ProxySectionField == field).ProxyFormControl;

        [Test]
        public void FacilityParameter_ValueShowsAndSaves_NewIsARowOfTheFacility()
        {
            // T1 is selected before the form opens, and the Facility_Parameter row in EddRows
            // carries task_code T1.
            Main.GetTaskChooser().SelectTask("T1");
            FacilityParameterForm form = Show<FacilityParameterForm>();
            ActivityControl section = Descendants(form).OfType<ActivityControl>().Single();
            Assert.That(Proxy(section, "param_value").Text, Is.EqualTo("1234"));

            // The assertion reads the table directly with no save step between, so typing into the
            // control must write through to the row at once.
            Proxy(section, "param_value").Text = "1250";
            Assert.That(Rows("Facility_Parameter").Single()["param_value"], Is.EqualTo("1250"));

            // The new row is the only one with no param_value, which is how the filter below
            // singles it out.
            Click(form, "new");
            DataRow created = Rows("Facility_Parameter", "param_value IS NULL").Single();
            Assert.That(created["facility_code"], Is.EqualTo("FAC1"));
        }

        [Test]
        public void FacilityParameter_NewRecordIsDatedAsTheOthersAndOpensOnItsPage()
        {
            Main.GetTaskChooser().SelectTask("T1");
            FacilityParameterForm form = Show<FacilityParameterForm>();

            Click(form, "new");

            DataRow created = Rows("Facility_Parameter", "param_value IS NULL").Single();
            // The date must have the same yyyy-MM-dd HH:mm:ss text form as the dates in EddRows,
            // not just any date that parses.
            Assert.That(created["measurement_date"], Does.Match(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$"));
            // After new, the section must show the new, empty record, not the 1234 of the existing
            // one.
            Assert.That(Proxy(Descendants(form).OfType<ActivityControl>().Single(), "param_value").Text, Is.Empty);
        }

        [Test]
        public void OpChecks_OneRowGridShowsItsRow()
        {
            OpChecksCalibrationForm form = Show<OpChecksCalibrationForm>();
            DataGridView rows = Descendants(Find<DataSectionTableControl>(form, "phSectionTableControl")).OfType<DataGridView>().Single();

            // RowCount checks the data. DisplayedRowCount(false) counts only fully visible rows,
            // so it fails when the grid is too short to show its one row.
            Assert.That(rows.RowCount, Is.EqualTo(1));
            Assert.That(rows.DisplayedRowCount(false), Is.EqualTo(1));
        }

        [Test]
        public void WaterLevelTable_WithNoSavedLayout_HeaderDateReachesEveryReading_DepthStaysPerReading()
        {
            WaterLevelTableForm form = Show<WaterLevelTableForm>();
            // Here the task is selected after the form is shown, the reverse of the facility
            // tests.
            Main.GetTaskChooser().SelectTask("T1");
            DataSectionControlAutoSize header = Field<DataSectionControlAutoSize>(form, "_waterLevelDataSectionControlAutoSize");
            // With no saved layout the header must hold these four fields in this order. First()
            // below relies on measurement_date coming first.
            Assert.That(header.GetControls().Select(p => p.ProxySectionField), Is.EqualTo(new[] { "measurement_date", "measured_by", "equipment_code", "task_code" }));

            header.GetControls().First().ProxyFormControl.Text = "2024-05-02 09:00:00";
            UltraGrid grid = Find<DataSectionTableControl>(form, "_dataSectionTableControl").Grid;
            // One header date edit must reach both readings, while the depth edit reaches MW-2
            // alone. Ordered by sys_loc_code, the expected rows are the new date with 12.5 kept
            // for MW-1 and the new date with 14.1 for MW-2.
            grid.Rows.Single(r => r.Cells["sys_loc_code"].Value.Equals("MW-2")).Cells["water_level_depth"].Value = "14.1";

            Assert.That(Rows("WaterLevel_v1").OrderBy(r => r["sys_loc_code"]).Select(r => r["measurement_date"] + " " + r["water_level_depth"]), Is.EqualTo(new[] { "2024-05-02 09:00:00 12.5", "2024-05-02 09:00:00 14.1" }));
        }

        [Test]
        public void LocationParam_WithNoSavedLayout_ParametersGridShowsItsColumns()
        {
            LocationParamForm form = Show<LocationParamForm>();
            // MW-1 is the location of the only LocationParameter_v1 row, so the grid has data to
            // lay out.
            SelectLocations("MW-1");
            UltraGrid grid = Field<UltraGrid>(form, "_resultUltraGrid");

            // Only visible columns count, and EquivalentTo ignores their order.
            Assert.That(grid.DisplayLayout.Bands[0].Columns.Cast<UltraGridColumn>().Where(c => !c.Hidden).Select(c => c.Header.Caption), Is.EquivalentTo(new[] { "Parameter", "Value", "Unit", "Date", "Remark" }));
        }
    }

    /// <summary>The input dialog in a large font. A fixture of its own: a font change rebuilds the
    /// WaterLevelTableForm's sections for the rest of the fixture.</summary>
    [TestFixture]
    public class CodeFaultsLargeFontTests : HostFixture
    {
        private static IEnumerable<Control> Descendants(Control control) => control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));

        [Test]
        public void WaterLevelTable_NewLocationDialogInALargeFont_SizesItsButtonsToTheirText()
        {
            WaterLevelTableForm form = Show<WaterLevelTableForm>();
            // Eight steps up here and eight steps down in the finally block, so the font is put
            // back even when the click throws.
            for (int i = 0; i < 8; i++)
                Click(form, "font_size_increase");
            List<string> seen = new List<string>(), tooSmall = new List<string>();
            // While the dialog is up, this handler measures each button's text in that button's
            // own font and records any button that is narrower or shorter than its text. It then
            // sets Cancel as the result.
            Answer<InputDialog>(dialog =>
            {
                foreach (Button button in Descendants(dialog).OfType<Button>())
                {
                    Size text = TextRenderer.MeasureText(button.Text, button.Font);
                    seen.Add(button.Text);
                    if (button.Width < text.Width || button.Height < text.Height)
                        tooSmall.Add(button.Text + " " + button.Size + " for text " + text);
                }
                dialog.DialogResult = DialogResult.Cancel;
            });
            try
            {
                Find<Button>(form, "_newLocationUltraButton").PerformClick();
            }
            finally
            {
                for (int i = 0; i < 8; i++)
                    Click(form, "fonts_size_decrease");
            }

            // Checking that exactly OK and Cancel were measured keeps an empty tooSmall list from
            // passing when the dialog never appeared.
            Assert.That(seen, Is.EquivalentTo(new[] { "OK", "Cancel" }));
            Assert.That(tooSmall, Is.Empty);
        }
    }
}
