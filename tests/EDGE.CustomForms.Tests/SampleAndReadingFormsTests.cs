/*
 * Tests the sample, reading, calibration and safety forms, each shown as a tab of the host window
 * on an EDD seeded with EddRows. The tests find the forms' controls by private field and control
 * names and press toolbar tools by key, as a user would. They check results in the in-memory
 * tables through Rows, or in the saved file through Saved. Answering covers modal prompts raised
 * during an action. Answer<T> is registered before an action that opens a choice dialog.
 */
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;

namespace EDGE.CustomForms.Tests
{
    /// <summary>The jobs of the sample, reading, calibration and safety forms, each as a tab of the host.</summary>
    [TestFixture]
    public class SampleAndReadingFormsTests : HostFixture
    {
        /// <summary>
        /// MW-1 has two pH readings on 5/1 and one on 6/1, which the location parameter tests
        /// expect as two pages. Each calibration record is linked to its pH row by
        /// EDGE_parent_rowID. Task T2 owns the safety meeting, and MW-1 already has sample S1 and a
        /// 12.5 water level.
        /// </summary>
        protected override string EddRows => @"
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><parameter_code>PH</parameter_code><measurement_date>5/1/2024 9:00 AM</measurement_date><parameter_value>7.1</parameter_value><minutes>0</minutes></LocationParameter_v1>
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><parameter_code>PH</parameter_code><measurement_date>5/1/2024 9:00 AM</measurement_date><parameter_value>7.3</parameter_value><minutes>1</minutes></LocationParameter_v1>
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><parameter_code>PH</parameter_code><measurement_date>6/1/2024 9:00 AM</measurement_date><parameter_value>6.9</parameter_value><minutes>0</minutes></LocationParameter_v1>
  <Op_Check_General><sys_loc_code>#comment</sys_loc_code></Op_Check_General>
  <Op_Check_General><EDGE_rowID>G1</EDGE_rowID><multiparameter_id>M1</multiparameter_id></Op_Check_General>
  <Op_Check_PH_ORP_COND><EDGE_parent_rowID>G1</EDGE_parent_rowID><Field>pH</Field></Op_Check_PH_ORP_COND>
  <YSIPreTripCalib_General><EDGE_rowID>Y1</EDGE_rowID><multiparameter_id>M2</multiparameter_id></YSIPreTripCalib_General>
  <YSIPreTripCalib_PH><EDGE_parent_rowID>Y1</EDGE_parent_rowID><buffer_pH>4</buffer_pH></YSIPreTripCalib_PH>
  <Task_v1><task_code>T2</task_code><task_desc>Annual</task_desc></Task_v1>
  <SafetyMeeting><task_code>T2</task_code><topics>Traffic</topics></SafetyMeeting>
  <FieldSample_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><task_code>T1</task_code></FieldSample_v1>
  <WaterLevel_v1><sys_loc_code>MW-1</sys_loc_code><measurement_date>5/1/2024 9:00 AM</measurement_date><water_level_depth>12.5</water_level_depth></WaterLevel_v1>
";

        /// <summary>
        /// Returns the form control bound to the field. Single throws unless exactly one proxy of
        /// the section has that field.
        /// </summary>
        private static Control Proxy(Control section, string field) => ((DataSectionControl)section).GetControls().Single(p => p.ProxySectionField == field).ProxyFormControl;

        /// <summary>
        /// The last argument is the number of pH rows expected for a new record: 3 for both
        /// calibration forms.
        /// </summary>
        [TestCase(typeof(OpChecksCalibrationForm), "Op_Check_General", "Op_Check_PH_ORP_COND", "M1", 3)]
        [TestCase(typeof(YSICalibrationForm), "YSIPreTripCalib_General", "YSIPreTripCalib_PH", "M2", 3)]
        public void Calibration_SingleRecordShows_NewRecordIsEnteredAndPaged(System.Type type, string general, string ph, string meter, int newPhRows)
        {
            // Show<T> is generic but the form type arrives at run time, so the protected instance
            // method is invoked through MakeGenericMethod.
            Form form = (Form)typeof(HostFixture).GetMethod("Show", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).MakeGenericMethod(type).Invoke(this, null);
            Control section = Find<DataSectionControl>(form, "generalSectionControl");
            DataSectionTableControl phGrid = Find<DataSectionTableControl>(form, "phSectionTableControl");
            Assert.That(Proxy(section, "multiparameter_id").Text, Is.EqualTo(meter));
            // Only one calibration record is expected to show at first, with its single pH row.
            Assert.That(phGrid.RowCount(), Is.EqualTo(1));

            Click(form, "addButton");
            Proxy(section, "multiparameter_id").Text = "M9";
            DataRow created = Rows(general, "multiparameter_id = 'M9'").Single();
            // The new general row's EDGE_rowID links its pH rows. The test expects three of them,
            // both in the table and in the grid.
            Assert.That(Rows(ph, "EDGE_parent_rowID = '" + created["EDGE_rowID"] + "'").Length, Is.EqualTo(newPhRows));
            Assert.That(phGrid.RowCount(), Is.EqualTo(newPhRows));
            NavigationControl pages = Find<NavigationControl>(form, "navigationControl1");
            // Two pages, one for the seeded record and one for the new record.
            Assert.That(pages.PageTotal, Is.EqualTo(2));

            // Paging left returns to the seeded record, whose meter id shows again.
            Find<Button>(pages, "_leftUltraButton").PerformClick();
            Assert.That(Proxy(section, "multiparameter_id").Text, Is.EqualTo(meter));
        }

        [TestCase(typeof(SafetyForm), "newButton", "SafetyMeeting")]
        [TestCase(typeof(SampleTableForm), "New", "FieldSample_v1")]
        [TestCase(typeof(WaterLevelTableForm), "New", "WaterLevel_v1")]
        public void NewRecordWithNoTaskChosenWhereNoneIsRequired_HasAnEmptyTaskCode(System.Type type, string tool, string table)
        {
            Form form = (Form)typeof(HostFixture).GetMethod("Show", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).MakeGenericMethod(type).Invoke(this, null);
            // With the chooser filtered to MW-2 and no task selected, the new record's task_code
            // is expected to be an empty string. The filter "task_code = ''" does not match null.
            Main.GetLocationChooser().FilterBySelection = true;
            SelectLocations("MW-2");
            Click(form, tool);

            Assert.That(Rows(table, "task_code = ''").Length, Is.EqualTo(1));
        }

        [Test]
        public void Safety_ShowsTheRecordWithItsTask_NewRecordTakesTheChosenTask()
        {
            SafetyForm form = Show<SafetyForm>();
            DataSectionControl safety = Find<DataSectionControl>(form, "safetySectionControl");
            DataSectionControl task = Find<DataSectionControl>(form, "taskSectionControl");
            // The seeded meeting belongs to T2, so the task section shows T2's description,
            // Annual.
            Assert.That(Proxy(safety, "topics").Text, Is.EqualTo("Traffic"));
            Assert.That(Proxy(task, "task_desc").Text, Is.EqualTo("Annual"));

            Main.GetTaskChooser().SelectTask("T1");
            Click(form, "newButton");
            Proxy(safety, "topics").Text = "Lifting";

            Assert.That(Rows("SafetyMeeting", "topics = 'Lifting'").Single()["task_code"], Is.EqualTo("T1"));
            Assert.That(Proxy(task, "task_desc").Text, Is.EqualTo("Quarterly"));
            // Both meetings, T2's and the new T1 one, are expected among the tab's rows.
            Assert.That(form.GetTabDataRows(null, null).Count, Is.EqualTo(2));
        }

        [Test]
        public void Safety_EddWithNoSafetyRecordOpenedAfterOneWithARecord_DeleteAfterTypingARecordDoesNotThrow()
        {
            SafetyForm form = Show<SafetyForm>();
            // Rewrites the EDD file with only the base rows and reopens it while the safety tab
            // stays shown. Typing and deleting then run against an EDD with no SafetyMeeting rows.
            System.IO.File.WriteAllText(EddFile, EDD_START + "</EDGE>");
            Main.OpenEdd(EddFile);
            Proxy(Find<DataSectionControl>(form, "safetySectionControl"), "topics").Text = "Noise";

            Assert.DoesNotThrow(() => Answering(DialogResult.Yes, () => Click(form, "deleteButton")));
        }

        [Test]
        public void Sample_NewSampleAtTheNextLocationIsEditedAndSaved_DefaultLayoutResetsTheSection()
        {
            SampleForm form = Show<SampleForm>();
            DataSectionControlAutoSize section = Find<DataSectionControlAutoSize>(form, "_sampleDataSectionControlAutoSize");
            Assert.That(section.GetControls().Single(p => p.ProxySectionField == "sys_sample_code").ProxyFormControl.Text, Is.EqualTo("S1"));

            Main.GetTaskChooser().SelectTask("T1");
            // The new sample is expected at MW-2 with task T1, as checked in the saved file after
            // Save.
            Click(form, "new", "_ultraToolbarsManager");
            section.GetControls().Single(p => p.ProxySectionField == "sys_sample_code").ProxyFormControl.Text = "S2";
            Find<Button>(form, "_saveUltraButton").PerformClick();
            DataRow saved = Saved().Tables["FieldSample_v1"].Select("sys_sample_code = 'S2'").Single();
            Assert.That(new[] { saved["sys_loc_code"], saved["task_code"] }, Is.EqualTo(new[] { "MW-2", "T1" }));

            // Stores a layout for the "sample" section with the single column sys_sample_code,
            // under the format's name.
            new Model.FormOptions(typeof(SampleForm), Main.GetFormat().FormatName).SetUserOption("sample", "FieldSample_v1|Sample|sys_sample_code¬Code");
            // Opening the setup and cancelling is expected to leave one control, from the stored
            // one-column layout.
            Answering(DialogResult.Cancel, () => Click(form, "setup_sample", "_ultraToolbarsManager"));
            Assert.That(section.GetControls().Count(), Is.EqualTo(1));
            // The default layout, confirmed with Yes, gives one control per FieldSample_v1 column.
            Answering(DialogResult.Yes, () => Click(form, "default_layout", "_ultraToolbarsManager"));
            Assert.That(section.GetControls().Count(), Is.EqualTo(Table("FieldSample_v1").Columns.Count));
        }

        [Test]
        public void Sample_NewSampleFromThePlannedSampleTakesItsPlan()
        {
            // Adds a planned sample for MW-2. Its matrix_code and sample_method are expected in
            // sample_matrix_code and sampling_method of the new sample.
            System.IO.File.WriteAllText(EddFile, EDD_START + EddRows + @"
  <SampleSPM_v1><sys_loc_code>MW-2</sys_loc_code><sys_sample_code>MW-2-PLAN</sys_sample_code><matrix_code>WG</matrix_code><sample_method>GRAB</sample_method></SampleSPM_v1>
</EDGE>");
            Main.OpenEdd(EddFile);
            SampleForm form = Show<SampleForm>();
            Main.GetLocationChooser().FilterBySelection = true;
            SelectLocations("MW-2");
            Click(form, "new", "_ultraToolbarsManager");
            DataRow created = Rows("FieldSample_v1", "sys_loc_code = 'MW-2'").Single();
            Assert.That(new[] { created["sys_sample_code"], created["sample_matrix_code"], created["sampling_method"] }, Is.EqualTo(new[] { "MW-2-PLAN", "WG", "GRAB" }));
        }

        [Test]
        public void SampleTable_NewRowForTheChosenLocationHasItsSample_TableEditsReachTheSample()
        {
            SampleTableForm form = Show<SampleTableForm>();
            Main.GetLocationChooser().FilterBySelection = true;
            SelectLocations("MW-2");
            Main.GetTaskChooser().SelectTask("T1");
            Click(form, "New");

            // The table form writes a FieldSample_MultiLocation row whose EDGE_parent_rowID is the
            // EDGE_rowID of the sample it belongs to.
            DataRow multi = Rows("FieldSample_MultiLocation").Single();
            DataRow sample = Rows("FieldSample_v1", "EDGE_rowID = '" + multi["EDGE_parent_rowID"] + "'").Single();
            Assert.That(new[] { sample["sys_loc_code"], sample["task_code"] }, Is.EqualTo(new[] { "MW-2", "T1" }));
            UltraGrid grid = Find<DataSectionTableControl>(form, "_dataSectionTableControl").Grid;
            // A grid edit must reach the parent FieldSample_v1 row, since the file is checked
            // there after Save.
            grid.Rows.Single().Cells["sample_matrix_code"].Value = "WG";
            Click(form, "Save");

            Assert.That(Saved().Tables["FieldSample_v1"].Select("sys_loc_code = 'MW-2'").Single()["sample_matrix_code"], Is.EqualTo("WG"));
        }

        [Test]
        public void SampleTable_HeaderEditsReachEveryRowAfterTheHeaderDateIsCleared()
        {
            SampleTableForm form = Show<SampleTableForm>();
            Main.GetLocationChooser().FilterBySelection = true;
            SelectLocations("MW-1", "MW-2");
            Main.GetTaskChooser().SelectTask("T1");
            // With two locations selected, New asks which to use. Pressing All creates a row for
            // each.
            Answer<EDGE.CustomForms.Forms.Dialogs.MessageDialog>(d => ((Button)d.Controls.Find("All", true)[0]).PerformClick());
            Click(form, "New");
            DataSectionControlAutoSize header = Field<DataSectionControlAutoSize>(form, "_sampleDataSectionControlAutoSize");
            // Clearing the header date first; the sampler typed afterwards is still expected on
            // both rows, whose sample_date is null.
            header.GetControls().Single(p => p.ProxySectionField == "sample_date").ProxyFormControl.Text = "";
            header.GetControls().Single(p => p.ProxySectionField == "sampler").ProxyFormControl.Text = "JD";

            Assert.That(Rows("FieldSample_MultiLocation", "sample_date IS NULL AND sampler = 'JD'").Length, Is.EqualTo(2));
        }

        [Test]
        public void SlugTest_NewTestForTheLocation_ReadingsTakeTheHeaderOnSave()
        {
            SlugTestForm form = Show<SlugTestForm>();
            Main.GetTaskChooser().SelectTask("T1");
            SelectLocations("MW-1");
            Click(form, "New");
            DataSectionControl header = Field<DataSectionControl>(form, "_slugTestDataSection");
            // The EDD holds no slug tests, so the first test at MW-1 is expected to get id 1.
            Assert.That(Proxy(header, "test_id").Text, Is.EqualTo("1"));

            UltraGrid grid = Field<UltraGrid>(form, "_resultUltraGrid");
            UltraGridRow reading = grid.AddNewRow();
            reading.Cells["depth_to_water"].Value = "12.5";
            reading.Cells["minutes"].Value = "2";
            // The header id is changed after the reading is added. On save, both rows are expected
            // to carry 7 with MW-1 and T1.
            Proxy(header, "test_id").Text = "7";
            Click(form, "Save");

            // Sorting by minutes puts the grid reading second. It alone has the 12.5 depth.
            DataRow[] saved = Saved().Tables["Slug_Test"].Select("", "minutes");
            Assert.That(saved.Select(r => new[] { r["sys_loc_code"], r["task_code"], r["test_id"] }), Is.EqualTo(new[] { new[] { "MW-1", "T1", "7" }, new[] { "MW-1", "T1", "7" } }));
            Assert.That(saved[1]["depth_to_water"], Is.EqualTo("12.5"));
        }

        [Test]
        public void WaterLevel_NewReadingsGoToTheNextLocations_TakeTodaysValues()
        {
            WaterLevelForm form = Show<WaterLevelForm>();
            DataSectionControlAutoSize general = Field<DataSectionControlAutoSize>(form, "_waterGeneralDataSectionControlAutoSize");
            DataSectionControlAutoSize water = Field<DataSectionControlAutoSize>(form, "_waterLevelDataSectionControlAutoSize");
            Click(form, "New");
            Assert.That(water.Enabled, Is.True);
            general.GetControls().Single(p => p.ProxySectionField == "measured_by").ProxyFormControl.Text = "JD";
            water.GetControls().Single(p => p.ProxySectionField == "water_level_depth").ProxyFormControl.Text = "14.1";
            Answering(DialogResult.Yes, () => Click(form, "New"));
            Click(form, "Save");

            DataRow[] saved = Saved().Tables["WaterLevel_v1"].Select();
            // The seeded reading has no measured_by, hence the double space. The first New is
            // expected at MW-2 with the typed values. The second New, confirmed with Yes, goes to
            // MW-1 and copies JD and 14.1.
            Assert.That(saved.Select(r => r["sys_loc_code"] + " " + r["measured_by"] + " " + r["water_level_depth"]), Is.EqualTo(new[] { "MW-1  12.5", "MW-2 JD 14.1", "MW-1 JD 14.1" }));
        }

        [Test]
        public void WaterLevelTable_NewReadingForTheChosenLocationTakesTheRoundsDate_HeaderEditsReachEveryReading()
        {
            WaterLevelTableForm form = Show<WaterLevelTableForm>();
            Main.GetLocationChooser().FilterBySelection = true;
            SelectLocations("MW-2");
            Main.GetTaskChooser().SelectTask("T1");
            Click(form, "New");
            // A display-only tool clicked between creating and checking the row; the new row is
            // expected to stay as created.
            Click(form, "font_size_increase");
            DataRow created = Rows("WaterLevel_v1", "sys_loc_code = 'MW-2'").Single();
            // The new reading takes the date of the existing reading (5/1/2024 9:00 AM), not the
            // current time.
            Assert.That(System.DateTime.Parse(created["measurement_date"].ToString()), Is.EqualTo(new System.DateTime(2024, 5, 1, 9, 0, 0)));

            UltraGrid grid = Find<DataSectionTableControl>(form, "_dataSectionTableControl").Grid;
            grid.Rows.Single(r => r.Cells["sys_loc_code"].Value.Equals("MW-2")).Cells["water_level_depth"].Value = "14.1";
            // measured_by typed once in the header is expected on both readings in the saved file.
            Field<DataSectionControlAutoSize>(form, "_waterLevelDataSectionControlAutoSize").GetControls().Single(p => p.ProxySectionField == "measured_by").ProxyFormControl.Text = "JD";
            Click(form, "Save");

            DataRow[] saved = Saved().Tables["WaterLevel_v1"].Select("", "sys_loc_code");
            Assert.That(saved.Select(r => r["sys_loc_code"] + " " + r["water_level_depth"] + " " + r["measured_by"]), Is.EqualTo(new[] { "MW-1 12.5 JD", "MW-2 14.1 JD" }));
        }

        [Test]
        public void WaterLevelTable_ReadingsCreatedTogetherKeepTheirOwnRowIds()
        {
            WaterLevelTableForm form = Show<WaterLevelTableForm>();
            SelectLocations("MW-1", "MW-2");
            // Delete, confirmed with Yes, clears the shown readings. New with All then creates one
            // reading per selected location.
            Answering(DialogResult.Yes, () => Click(form, "Delete"));
            Answer<EDGE.CustomForms.Forms.Dialogs.MessageDialog>(d => ((Button)d.Controls.Find("All", true)[0]).PerformClick());
            Click(form, "New");

            // Two distinct row ids mean each reading created by the same New got its own
            // EDGE_rowID.
            Assert.That(Rows("WaterLevel_v1").Select(r => r["EDGE_rowID"]).Distinct().Count(), Is.EqualTo(2));
        }

        [Test]
        public void LocationParam_ShowsTheLocationsReadingsByPage_EditsAreSaved()
        {
            LocationParamForm form = Show<LocationParamForm>();
            SelectLocations("MW-1");
            UltraGrid grid = Field<UltraGrid>(form, "_resultUltraGrid");
            NavigationControl pages = Field<NavigationControl>(form, "_pageNavigationControl");

            Assert.That(pages.PageTotal, Is.EqualTo(2));
            // The first page shows only the 5/1 readings, 7.1 and 7.3. The 6/1 reading is filtered
            // out there.
            Assert.That(grid.Rows.Where(r => !r.IsFilteredOut).Select(r => r.Cells["parameter_value"].Value), Is.EqualTo(new[] { "7.1", "7.3" }));
            // The grid is expected to host a DataGridView as a child control; its columns are
            // compared in display order.
            DataGridView view = grid.Controls.OfType<DataGridView>().Single();
            Assert.That(view.Columns.Cast<DataGridViewColumn>().OrderBy(c => c.DisplayIndex).Select(c => c.HeaderText), Is.EqualTo(new[] { "Parameter", "Value", "Unit", "Date", "Remark" }));
            view[view.Columns.Cast<DataGridViewColumn>().Single(c => c.HeaderText == "Value").Index, 0].Value = "7.2";
            // DoEvents lets the cell edit commit before Save writes the file.
            Application.DoEvents();
            Click(form, "Save");

            Assert.That(Saved().Tables["LocationParameter_v1"].Rows[0]["parameter_value"], Is.EqualTo("7.2"));
        }

        [Test]
        public void Sample_ASecondSampleOfTheDayTakesTheGeneralValuesOfTheLatest()
        {
            SampleForm form = Show<SampleForm>();
            Click(form, "new", "_ultraToolbarsManager");
            Field<ProxyControl>(form, "_sampleSamplerProxyControl").ProxyFormControl.Text = "AB";
            Click(form, "new", "_ultraToolbarsManager");

            // The first new sample is expected at MW-2 and gets the typed sampler AB. The second,
            // at MW-1, copies AB from that latest sample.
            Assert.That(Rows("FieldSample_v1", "Sampler = 'AB'").Select(r => r["sys_loc_code"]), Is.EqualTo(new[] { "MW-2", "MW-1" }));
        }

        [Test]
        public void LocationParam_AGridRowJoinsThePageOfTheShownReading()
        {
            LocationParamForm form = Show<LocationParamForm>();
            SelectLocations("MW-1");
            UltraGrid grid = Field<UltraGrid>(form, "_resultUltraGrid");
            grid.AddNewRow().Cells["parameter_value"].Value = "7.4";

            DataRow added = Rows("LocationParameter_v1", "parameter_value = '7.4'").Single();
            // A row added to the grid takes the location, parameter and date of the reading shown
            // on the page.
            Assert.That(new[] { added["sys_loc_code"], added["parameter_code"], added["measurement_date"] }, Is.EqualTo(new[] { "MW-1", "PH", "5/1/2024 9:00 AM" }));
            // The added row joins that page, making three visible rows.
            Assert.That(grid.Rows.Count(r => !r.IsFilteredOut), Is.EqualTo(3));
        }

        [Test]
        public void OpChecks_DeleteRemovesTheRecordWithItsRows()
        {
            OpChecksCalibrationForm form = Show<OpChecksCalibrationForm>();
            Answering(DialogResult.Yes, () => Click(form, "deleteButton"));

            // Deleting G1 removes its linked pH row too and clears the section.
            Assert.That(Rows("Op_Check_General", "EDGE_rowID = 'G1'"), Is.Empty);
            Assert.That(Rows("Op_Check_PH_ORP_COND"), Is.Empty);
            Assert.That(Proxy(Find<DataSectionControl>(form, "generalSectionControl"), "multiparameter_id").Text, Is.Empty);
        }

        [Test]
        public void ALocationCodeWithAnApostropheIsSelectedInEachCustomForm_FieldSampleFormWorksOnItsSample()
        {
            System.IO.File.WriteAllText(EddFile, EDD_START + EddRows + @"
  <Location_v1><sys_loc_code>O'Hare</sys_loc_code></Location_v1>
  <FieldSample_v1><sys_loc_code>O'Hare</sys_loc_code><sys_sample_code>O'Hare-20240115</sys_sample_code><EDGE_rowID>R9</EDGE_rowID></FieldSample_v1>
  <ActivitySPM_v1><sys_loc_code>O'Hare</sys_loc_code><activity_code>LOCK_PRESENT</activity_code></ActivitySPM_v1>
  <ActivitySPM_v1><sys_loc_code>O'Hare</sys_loc_code><activity_code>water_level</activity_code></ActivitySPM_v1>
  <COC_v1><chain_of_custody>COC-1</chain_of_custody></COC_v1>
</EDGE>");
            Main.OpenEdd(EddFile);
            // Every tab from the custom forms namespace is shown and given the apostrophe
            // location. Each ShowTab must succeed, and no step may throw.
            foreach (string tab in Main.GetTabs().Where(t => t.Form.GetType().Namespace == typeof(FieldSampleForm).Namespace).Select(t => t.Name).ToList())
            {
                Assert.That(Main.ShowTab(tab), Is.True);
                SelectLocations("O'Hare");
            }

            FieldSampleForm form = Show<FieldSampleForm>();
            SelectLocations("O'Hare");
            Assert.That(Proxy(Field<DataSectionControl>(form, "_sampleDataSectionControl"), "sys_sample_code").Text, Is.EqualTo("O'Hare-20240115"));
            // Entering a water level is expected to create a WaterLevel_Purge row carrying the
            // location's sample code.
            Proxy(Field<DataSectionControl>(form, "_waterDataSectionControl"), "water_level_depth").Text = "12.5";
            // Checking the first COC box is expected to link COC-1 to the sample in
            // SampleCOCSPM_v1.
            Field<FlowLayoutPanel>(Field<COCSelector>(form, "cocSelector1"), "_flowLayoutPanel").Controls.OfType<CheckBox>().First().Checked = true;

            // Inside the filter, the apostrophe is doubled so it stays part of the string literal.
            Assert.That(Rows("WaterLevel_Purge", "sys_loc_code = 'O''Hare'").Single()["sys_sample_code"], Is.EqualTo("O'Hare-20240115"));
            Assert.That(Rows("SampleCOCSPM_v1", "chain_of_custody = 'COC-1'").Single()["sys_sample_code"], Is.EqualTo("O'Hare-20240115"));
        }
    }
}
