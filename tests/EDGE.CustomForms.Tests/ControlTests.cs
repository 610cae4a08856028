/*
 * Exercises the custom-form controls against the format and EDD tables supplied by FormatFixture.
 * Each test adds rows with AddRow, given a table name followed by column/value pairs. It then
 * binds a control to a table field or a section string and drives it the way a user would, by
 * setting editor text or checking boxes. The assertions read back what ended up in the rows. Find
 * walks the control tree so tests can reach checkboxes the COC selector builds for itself. The
 * fixture runs in a single-threaded apartment because it creates WinForms controls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.Extra.Controls;
using Infragistics.Win.UltraWinEditors;
using NUnit.Framework;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Tests
{
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class ControlTests : FormatFixture
    {
        [Test]
        public void ProxyControlShowsTheFieldAndWritesEditsBack()
        {
            // start_date carries a time of day, so the Time control's DateTime is checked for the
            // full value and not only the date.
            DataRow location = AddRow("Location_v1", "sys_loc_code", "MW-1", "loc_desc", "Well", "start_date", new DateTime(2024, 5, 1, 9, 30, 0));
            ProxyControl text = new ProxyControl { ProxySectionName = "Location_v1", ProxySectionField = "loc_desc", ProxyControlType = ProxyControl.ControlType.TextBox };
            text.EdgeFormat = Format;
            ProxyControl time = new ProxyControl { ProxySectionName = "Location_v1", ProxySectionField = "start_date", ProxyControlType = ProxyControl.ControlType.Time };
            time.EdgeFormat = Format;

            // Both controls are given the row before the editor is read; setting the editor text
            // afterwards is expected to write Pond straight into the row, with no save call.
            text.DisplayRow(location);
            time.DisplayRow(location);
            UltraTextEditor editor = (UltraTextEditor)text.ProxyFormControl;
            Assert.AreEqual("Well", editor.Text);
            editor.Text = "Pond";

            Assert.AreEqual("Pond", location["loc_desc"]);
            Assert.IsInstanceOf<TimeControl>(time.ProxyFormControl);
            Assert.AreEqual(new DateTime(2024, 5, 1, 9, 30, 0), ((TimeControl)time.ProxyFormControl).DateTime);
        }

        [Test]
        public void DataSectionShowsTheRecordWritesEditsAndReportsAValueWithNoRow()
        {
            DataRow location = AddRow("Location_v1", "sys_loc_code", "MW-1", "loc_desc", "Well");
            DataSectionControl section = new DataSectionControl { Width = 700 };
            // The section string holds the table name, the title, then field and caption pairs
            // joined by ¬. The asserts expect the title Location and controls for sys_loc_code and
            // loc_desc, in that order.
            DataSectionControl.SetupDataSectionControl(section, Format, "Location_v1", "Location_v1|Location|sys_loc_code¬Code¬loc_desc¬Description");
            string typed = null;

            section.UpdateForRecord(location);
            List<ProxyControl> controls = section.GetControls().ToList();
            // controls[1] is the loc_desc control, the second pair in the section string.
            Control description = controls[1].ProxyFormControl;
            string shown = description.Text;
            description.Text = "Pond";
            // With a handler set, typing into a control while no row is shown is expected to
            // report the value to the handler instead of writing it to a row.
            section.NoRowEventHandler = (ref IControlRowBinder sender, string value) => typed = value;
            section.SetupControl(false);
            section.UpdateForRecord(null);
            // Last() is the loc_desc control again; UpdateForRecord(null) left the section without
            // a row, so this text is expected to reach the handler as New.
            section.GetControls().Last().ProxyFormControl.Text = "New";

            CollectionAssert.AreEqual(new[] { "sys_loc_code", "loc_desc" }, controls.Select(c => c.ProxySectionField));
            Assert.AreEqual("Location", section.SectionTitle);
            Assert.AreEqual("Well", shown);
            Assert.AreEqual("Pond", location["loc_desc"]);
            Assert.AreEqual("New", typed);
        }

        [Test]
        public void DataSectionWithoutAHandlerCreatesTheLocationsRecord()
        {
            DataRow location = AddRow("Location_v1", "sys_loc_code", "MW-1");
            DataSectionControlAutoSize section = new DataSectionControlAutoSize { Width = 700 };
            // The section shows LocationParameter_v1, but the only row is a Location_v1 row. With
            // no NoRowEventHandler set, the first edit is expected to create a
            // LocationParameter_v1 row keyed to that location's MW-1.
            DataSectionControlAutoSize.SetupDataSectionControl(section, Format, "LocationParameter_v1", "LocationParameter_v1|Parameter|parameter_value¬Value");

            section.UpdateForLocation(location);
            section.GetControls().Single().ProxyFormControl.Text = "7.1";

            // Single() also checks that the edit created exactly one row.
            DataRow created = Format.Edd.Tables["LocationParameter_v1"].Rows.Cast<DataRow>().Single();
            Assert.AreEqual("MW-1", created["sys_loc_code"]);
            Assert.AreEqual("7.1", created["parameter_value"]);
        }

        [Test]
        public void DataSectionTableShowsTheRowsOfItsRecords()
        {
            DataRow first = AddRow("FieldSample_v1", "sys_sample_code", "S-1", "EDGE_parent_rowID", "P-1");
            AddRow("FieldSample_v1", "sys_sample_code", "S-2", "EDGE_parent_rowID", "P-1");
            AddRow("FieldSample_v1", "sys_sample_code", "S-3", "EDGE_parent_rowID", "P-2");
            DataSectionTableControl table = new DataSectionTableControl { Width = 700 };
            DataSectionTableControl.SetupDataSectionTableControl(table, Format, "FieldSample_v1", "FieldSample_v1|Samples|sys_sample_code¬Sample");

            // Only first is passed. The table is expected to show every row sharing its
            // EDGE_parent_rowID value P-1, so S-2 joins and S-3 (P-2) stays out, giving RowCount
            // 2.
            table.UpdateForRecords(new List<DataRow> { first }, "EDGE_parent_rowID");

            Assert.AreEqual(2, table.RowCount());
            CollectionAssert.AreEquivalent(new[] { "S-1", "S-2" }, table.ReturnSelected(true).Select(r => r["sys_sample_code"]));
        }

        [Test]
        public void CocSelectorAddsAndRemovesTheSampleGroupRow()
        {
            COCSelector selector = NewCocSelector();
            selector.DisplayData("COC-1", "MW-1", "S-1", "R-1");
            CheckBox voc = Find<CheckBox>(selector).Single(c => c.Text == "VOC");
            DataTable sampleCoc = Format.Edd.Tables["SampleCOCSPM_v1"];

            // Checking the VOC box adds one SampleCOCSPM_v1 row built from the DisplayData
            // arguments. The values are copied before unchecking, because unchecking removes the
            // row from the table.
            voc.Checked = true;
            DataRow added = sampleCoc.Rows.Cast<DataRow>().Single();
            object[] values = { added["chain_of_custody"], added["sys_sample_code"], added["method_analyte_group_code"], added["EDGE_parent_rowID"] };
            voc.Checked = false;

            // COC-1, S-1 and R-1 come from DisplayData's arguments and VOC from the box; the
            // location argument MW-1 is not among the columns checked.
            CollectionAssert.AreEqual(new object[] { "COC-1", "S-1", "VOC", "R-1" }, values);
            Assert.AreEqual(0, sampleCoc.Select().Length);
        }

        [TestCase(true)]
        [TestCase(false)]
        public void CocSelectorSetUpAgainOnAFormatReopenKeepsOneBoxPerGroup(bool withMemberList)
        {
            COCSelector selector = NewCocSelector();

            // The selector was already set up by NewCocSelector. Setting it up again, once with an
            // empty member list and once with null, must not add a second VOC box.
            selector.SetUp(Format, new List<string> { "VOC" }, withMemberList ? new List<string>() : null);

            Assert.AreEqual(1, Find<CheckBox>(selector).Count(c => c.Text == "VOC"));
        }

        /// <summary>
        /// Adds the COC_v1 row the selector reads, then sets the selector up with the single group
        /// VOC and an empty member list.
        /// </summary>
        private COCSelector NewCocSelector()
        {
            AddRow("COC_v1", "chain_of_custody", "COC-1", "lab_code", "LAB");
            COCSelector selector = new COCSelector();
            selector.SetUp(Format, new List<string> { "VOC" }, new List<string>());
            return selector;
        }

        /// <summary>
        /// Depth-first: each child is yielded before its own descendants, at any depth. The control
        /// passed in is never yielded itself.
        /// </summary>
        internal static IEnumerable<T> Find<T>(Control control) where T : Control
        {
            foreach (Control child in control.Controls)
            {
                if (child is T)
                {
                    yield return (T)child;
                }
                foreach (T nested in Find<T>(child))
                {
                    yield return nested;
                }
            }
        }
    }
}
