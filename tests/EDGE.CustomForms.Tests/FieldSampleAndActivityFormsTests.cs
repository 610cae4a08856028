/*
 * Runs the host's custom forms end to end. SetUp writes an EDD into a fresh temp folder and
 * deletes settings.xml. A test may then add rows with AddToEdd and options with SetOption before
 * Open opens the shipped format and that EDD in Main. Show brings a form's tab forward for chosen
 * locations and returns the form. Private fields are read by reflection through Field, toolbar
 * tools are pressed through Click, and Answer's timer answers modal dialogs while the action
 * blocks. Rows reads the EDD tables for the assertions. Options and EDD rows must come before
 * Open, and Open before Show.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using EDGE.CustomForms.Model;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Tests
{
    /// <summary>
    /// The host's main window on the shipped format and an EDD the test writes, with the custom forms created as tabs.
    /// </summary>
    // Runs first: it opens the format for each test, and each opening is slower with every window the other fixtures left.
    [TestFixture, Apartment(System.Threading.ApartmentState.STA), Order(1)]
    public class FieldSampleAndActivityFormsTests
    {
        /// <summary>
        /// Two locations, each with one sample and one PH result, plus two LOCK_PRESENT visits at
        /// MW-2 owned by ActivityExtraForm2, which the paging test moves between.
        /// </summary>
        private const string EDD = @"<?xml version=""1.0"" standalone=""yes""?>
<EDGE>
  <Task_v1><task_code>T1</task_code><task_desc>Quarterly</task_desc></Task_v1>
  <Location_v1><sys_loc_code>MW-1</sys_loc_code></Location_v1>
  <Location_v1><sys_loc_code>MW-2</sys_loc_code></Location_v1>
  <FieldSample_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><EDGE_rowID>R1</EDGE_rowID></FieldSample_v1>
  <FieldSample_v1><sys_loc_code>MW-2</sys_loc_code><sys_sample_code>S2</sys_sample_code><EDGE_rowID>R2</EDGE_rowID></FieldSample_v1>
  <FieldResults_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>FIELD_PARAMS</method_analyte_group_code><cas_rn>PH</cas_rn><result_value>7.1</result_value></FieldResults_v1>
  <FieldResults_v1><sys_loc_code>MW-2</sys_loc_code><sys_sample_code>S2</sys_sample_code><method_analyte_group_code>FIELD_PARAMS</method_analyte_group_code><cas_rn>PH</cas_rn><result_value>6.4</result_value></FieldResults_v1>
  <LocationParameter_v1><sys_loc_code>MW-2</sys_loc_code><activity_type>LOCK_PRESENT</activity_type><parameter_code>LOCK_PRESENT</parameter_code><measurement_date>2024-05-01</measurement_date><record_owner>ActivityExtraForm2</record_owner></LocationParameter_v1>
  <LocationParameter_v1><sys_loc_code>MW-2</sys_loc_code><activity_type>LOCK_PRESENT</activity_type><parameter_code>LOCK_PRESENT</parameter_code><measurement_date>2024-06-01</measurement_date><record_owner>ActivityExtraForm2</record_owner></LocationParameter_v1>
</EDGE>";

        private Main _main;
        private string _dir;
        /// <summary>
        /// Holds the title and control texts of every modal dialog Answer sees, so tests can assert
        /// on the messages shown. It is cleared in SetUp.
        /// </summary>
        private readonly List<string> _messages = new List<string>();

        [SetUp]
        public void OpenFormatAndEdd()
        {
            _dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(_dir);
            File.WriteAllText(Path.Combine(_dir, "edd.xml"), EDD);
            // settings.xml beside the test assembly is deleted, so each test starts without the
            // file an earlier test may have left.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
            _messages.Clear();
        }

        [TearDown]
        public void CloseEdd()
        {
            // _main is set by Open, which each test in this fixture calls.
            _main.CloseEdd();
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Extra rows: a COC for S1 with one VOC container whose barcode is B-1, and a location
        /// MW-3 with no samples but an alert_purge_criteria value.
        /// </summary>
        private const string COC = @"<COC_v1><chain_of_custody>COC-1</chain_of_custody></COC_v1>
  <SampleCOCSPM_v1><sys_sample_code>S1</sys_sample_code><chain_of_custody>COC-1</chain_of_custody><method_analyte_group_code>VOC</method_analyte_group_code><number_of_containers>2</number_of_containers></SampleCOCSPM_v1>
  <ContractMagSPM_Bottles><sys_sample_code>S1</sys_sample_code><chain_of_custody>COC-1</chain_of_custody><method_analyte_group_code>VOC</method_analyte_group_code><container_code>VOA40</container_code><nbofCont>2</nbofCont><barcode>B-1</barcode></ContractMagSPM_Bottles>
  <Location_v1><sys_loc_code>MW-3</sys_loc_code><alert_purge_criteria>LOWFLOW</alert_purge_criteria></Location_v1>";

        /// <summary>Adds rows to the EDD the next Open reads.</summary>
        private void AddToEdd(string rows) => File.WriteAllText(Path.Combine(_dir, "edd.xml"), EDD.Replace("</EDGE>", rows + "</EDGE>"));

        /// <summary>Opens the format and the EDD in the host (the options set before are read by the forms).</summary>
        private void Open()
        {
            // Open can be called twice in one test, as the default-layout test does to read back
            // what the first opening stored.
            _main = Main.GetInstance();
            _main.Show();
            _main.OpenFormat(Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd"));
            _main.OpenEdd(Path.Combine(_dir, "edd.xml"));
            Application.DoEvents();
        }

        /// <summary>
        /// Stores a user option for the form type under the EDGE group key; it only takes effect if
        /// Open follows.
        /// </summary>
        private static void SetOption(Type form, string key, string value) => new FormOptions(form, "EDGE").SetUserOption(key, value);

        private T Show<T>(string name, params string[] locations) where T : Form
        {
            // The tab is shown before the locations are selected, and DoEvents lets the form react
            // to the selection before it is returned. Single throws if no tab has that name.
            _main.ShowTab(name);
            _main.GetLocationChooser().SelectLocations(locations);
            Application.DoEvents();
            return (T)_main.GetTabs().Single(t => t.Name == name).Form;
        }

        private static T Field<T>(object owner, string name)
        {
            Type type = owner.GetType();
            // Walks up from the runtime type until a class declares the private field, since it
            // may sit on a base form. A name found nowhere runs past object to a null type and
            // throws.
            while (type.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic) == null)
                type = type.BaseType;
            return (T)type.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        private static void Click(object form, string manager, string key)
        {
            UltraToolbarsManager tools = Field<UltraToolbarsManager>(form, manager);
            tools.Click(tools.Tools[key]);
            Application.DoEvents();
        }

        /// <summary>
        /// An empty filter returns every row of the table.
        /// </summary>
        private DataRow[] Rows(string table, string filter) => _main.GetFormat().Edd.Tables[table].Select(filter);

        /// <summary>Answers each modal dialog the action opens: fills it, then presses its button or gives it the result.</summary>
        private void Answer(Action action, DialogResult result, Action<Form> fill = null, Func<Form, bool> close = null)
        {
            // A WinForms timer ticks on the UI thread's message loop, which keeps running inside a
            // modal dialog's own loop. So it sees and answers dialogs while action() has not yet
            // returned.
            using (Timer timer = new Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    // Each tick handles every modal form other than the main window. ToList copies
                    // them first, because setting DialogResult closes a form and so changes
                    // OpenForms.
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f != _main).ToList())
                    {
                        _messages.Add(form.Text + " " + string.Join(" ", Descendants(form).Select(c => c.Text)));
                        fill?.Invoke(form);
                        // A dialog that close rejects is only recorded and filled on each tick and
                        // stays open. The depth test uses this to let DataInput close through its
                        // own buttons.
                        if (close == null || close(form))
                            form.DialogResult = result;
                    }
                };
                timer.Start();
                // The using block disposes the timer as soon as action returns, so dialogs opened
                // later are not answered.
                action();
            }
        }

        [Test]
        public void HostCreatesTheCustomFormsAsTabsInTheFormatsOrder()
        {
            Open();
            List<string> names = _main.GetTabs().Select(t => t.Name).ToList();

            Assert.That(names.IndexOf("FieldSampleForm"), Is.EqualTo(names.IndexOf("TabFieldSamples") + 1));
            Assert.That(names.IndexOf("ActivityForm"), Is.EqualTo(names.IndexOf("FieldSampleForm") + 1));
            Assert.That(names, Does.Contain("ActivityExtraForm").And.Contain("ActivityExtraForm2").And.Contain("DepthForm").And.Contain("Boring Log")
                .And.Contain("FacilityParameterForm").And.Contain("FieldResultsSummary"));
        }

        [Test]
        public void FieldSampleFormListsCreatesEditsAndDeletesSamples()
        {
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            PopupMenuTool samples = (PopupMenuTool)Field<UltraToolbarsManager>(form, "ultraToolbarsManager1").Tools["SampleID"];
            // The caption counts the location's samples: MW-1 starts with S1 alone, giving Sample
            // (1), and after new it is expected to read Sample (2).
            string listed = samples.SharedProps.Caption;

            // The question the new tool asks is answered Yes. The created row is then found by its
            // record_owner, FieldSampleForm.
            Answer(() => Click(form, "ultraToolbarsManager1", "new"), DialogResult.Yes);
            DataRow created = Rows("FieldSample_v1", "record_owner = 'FieldSampleForm'").Single();
            List<ProxyControl> fields = Field<DataSectionControl>(form, "_sampleDataSectionControl").GetControls().ToList();
            fields.Single(c => c.ProxySectionField == "sys_sample_code").ProxyFormControl.Text = "S3";
            fields.Single(c => c.ProxySectionField == "sample_name").ProxyFormControl.Text = "Pump";
            string listedAfter = samples.SharedProps.Caption;
            object[] values = { created["sys_loc_code"], created["sample_name"] };
            // The delete prompt is answered Yes. The created row is expected to end Detached,
            // taken out of its table.
            Answer(() => Click(form, "ultraToolbarsManager1", "delete"), DialogResult.Yes);

            Assert.AreEqual("Sample (1)", listed);
            Assert.AreEqual("Sample (2)", listedAfter);
            CollectionAssert.AreEqual(new[] { "MW-1", "Pump" }, values);
            Assert.AreEqual(DataRowState.Detached, created.RowState);
        }

        [Test]
        public void FieldSampleFormKeepsTheDefaultLayoutAndCreatesThePurgeRowOnTheFirstEdit()
        {
            Open();
            // The default-layout choice is confirmed, and the second Open reads it back. The
            // sample section is then expected to begin with sys_sample_code and sample_name.
            Answer(() => Click(Show<FieldSampleForm>("FieldSampleForm", "MW-1"), "ultraToolbarsManager1", "default_layout"), DialogResult.Yes);
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            List<string> sample = Field<DataSectionControl>(form, "_sampleDataSectionControl").GetControls().Select(c => c.ProxySectionField).ToList();

            // MW-1 has no WaterLevel_Purge row before this edit. The first edit is expected to
            // create one, tied to the shown sample S1.
            Field<DataSectionControl>(form, "_waterDataSectionControl").GetControls().Single(c => c.ProxySectionField == "water_level_depth").ProxyFormControl.Text = "12.5";

            CollectionAssert.AreEqual(new[] { "sys_sample_code", "sample_name" }, sample.Take(2));
            DataRow purge = Rows("WaterLevel_Purge", "sys_loc_code = 'MW-1'").Single();
            Assert.AreEqual("S1", purge["sys_sample_code"]);
            Assert.AreEqual("12.5", purge["water_level_depth"]);
        }

        [Test]
        public void FieldSampleFormCreatesACocAndExportsToLite()
        {
            Open();
            _main.ShowTab("FieldSampleForm");
            Application.DoEvents();
            // The export tool must already be among the form's ToolStrip items once its tab is
            // shown, before any location is selected.
            Assert.That(Descendants(_main.GetTabs().Single(t => t.Name == "FieldSampleForm").Form).OfType<ToolStrip>().SelectMany(t => t.Items.Cast<ToolStripItem>()).Select(i => i.Name), Does.Contain("edef.export"));
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");

            // The new-COC dialog gets COC-9 in its cocId control before OK is given.
            Answer(() => Click(form, "_cocUltraToolbarsManager", "new_coc"), DialogResult.OK, d => d.Controls["cocId"].Text = "COC-9");
            // the manager's new-row line entered and left
            Answer(() => Click(form, "_cocUltraToolbarsManager", "coc_manager"), DialogResult.OK, d =>
            {
                DataGridView cocs = (DataGridView)d.Controls["cocs"];
                // COC_v1 is expected to hold COC-9 alone afterwards, so visiting the blank line
                // must not add a row. DoEvents lets the grid process the move before leaving it.
                cocs.CurrentCell = cocs[0, cocs.Rows.Count - 1];
                Application.DoEvents();
                cocs.CurrentCell = cocs[0, 0];
            });
            Answer(() => Click(form, "ultraToolbarsManager1", "edef.export"), DialogResult.OK);

            Assert.That(Rows("COC_v1", "").Select(r => r["chain_of_custody"]), Is.EqualTo(new[] { "COC-9" }));
            // Exports are appended to the list, so the last entry is the one this export produced.
            Assert.AreEqual("MW-1", _main.GetLiteManager().GetExport().Last().Location);
        }

        [Test]
        public void FieldSampleFormExportsEachSampleOfALocationWithItsOwnPurgeRow()
        {
            // MW-1 gets a second sample S3, and each sample gets its own WaterLevel_Purge row,
            // with depths 10 and 20.
            AddToEdd(@"<FieldSample_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S3</sys_sample_code><EDGE_rowID>R3</EDGE_rowID></FieldSample_v1>
  <WaterLevel_Purge><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><water_level_depth>10</water_level_depth></WaterLevel_Purge>
  <WaterLevel_Purge><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S3</sys_sample_code><water_level_depth>20</water_level_depth></WaterLevel_Purge>");
            // WATER_LEVEL is the group name read back from each exported form below, and
            // water_level_depth is the field in it.
            SetOption(typeof(FieldSampleForm), "WATER_LEVEL", "WaterLevel_Purge|Water Level|water_level_depth¬water_level_depth");
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            // Counting the exports first lets the check skip earlier entries. Each sample must
            // then export its own depth, 10 and 20, rather than one row's value twice.
            int exported = _main.GetLiteManager().GetExport().Count;

            Answer(() => Click(form, "ultraToolbarsManager1", "edef.export"), DialogResult.OK);

            CollectionAssert.AreEquivalent(new[] { "10", "20" }, _main.GetLiteManager().GetExport().Skip(exported)
                .Select(f => f.GetGroups().Single(g => g.Name == "WATER_LEVEL").GetFields().Single(x => x.Name == "water_level_depth").GetValue().ToString()));
        }

        [Test]
        public void FieldSampleFormListsTheContainersOfTheSelectedSample()
        {
            AddToEdd(COC);
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");

            // The container grid is COCContainerControl's private ultraGrid1, reached in two
            // reflection steps.
            UltraGrid containers = Field<UltraGrid>(Field<SyreRa.EDGE.Extra.COC.COCContainerControl>(form, "cocContainerControl1"), "ultraGrid1");

            Assert.That(containers.Rows.Select(r => r.Cells["barcode"].Value.ToString()), Has.Member("B-1"));
            // Every container row is expected under VOC, the only group in the added rows.
            Assert.That(containers.Rows.Select(r => r.Cells["method_analyte_group"].Value.ToString()), Has.All.EqualTo("VOC"));
        }

        [Test]
        public void FieldSampleFormClearsTheContainersAtALocationWithoutSamples()
        {
            AddToEdd(COC);
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            // Showing MW-3, which has no samples, on the same tab must empty the grid that was
            // filled for MW-1.
            Show<FieldSampleForm>("FieldSampleForm", "MW-3");

            Assert.IsEmpty(Field<UltraGrid>(Field<SyreRa.EDGE.Extra.COC.COCContainerControl>(form, "cocContainerControl1"), "ultraGrid1").Rows);
        }

        [Test]
        public void FieldSampleFormKeepsTheBatchPartnersOfTheSelectedSample()
        {
            AddToEdd(@"<FieldBatchPartner><qc_sys_sample_code>S1</qc_sys_sample_code><sys_sample_code>S1-FD</sys_sample_code><EDGE_parent_rowID>R1</EDGE_parent_rowID></FieldBatchPartner>
  <FieldBatchPartner><qc_sys_sample_code>S2</qc_sys_sample_code><sys_sample_code>S2-FD</sys_sample_code><EDGE_parent_rowID>R2</EDGE_parent_rowID></FieldBatchPartner>");
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            UltraGrid partners = Field<UltraGrid>(form, "_fieldBatchGrid");
            Infragistics.Win.Misc.UltraExpandableGroupBox box = Field<Infragistics.Win.Misc.UltraExpandableGroupBox>(form, "ultraExpandableGroupBox5");
            // With sample S1 selected, only its partner S1-FD is expected to show; S2-FD belongs
            // to parent R2.
            List<object> shown = partners.Rows.Where(r => !r.Hidden).Select(r => r.Cells["sys_sample_code"].Value).ToList();

            // The new row is expected to be prefilled with the selected sample's S1 and row ID R1.
            // Its sys_sample_code stays empty, which is the empty string in the final table check.
            UltraGridRow added = partners.AddNewRow();
            // The dialog the delete opens is answered No. The final check still expects S1-FD gone
            // from FieldBatchPartner, leaving S2-FD and the added row.
            Answer(() => partners.Rows.Single(r => "S1-FD".Equals(r.Cells["sys_sample_code"].Value)).Delete(), DialogResult.No);
            // QuestionDialog.Answer supplies the text the double-click asks for. The finally block
            // puts it back to null whatever the invoke does.
            QuestionDialog.Answer = m => "Duplicates";
            // OnDoubleClick is protected on Control, so reflection raises the box's double-click.
            // The title given is expected on the box and stored as the BATCH_TITLE option.
            try { typeof(Control).GetMethod("OnDoubleClick", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(box, new object[] { EventArgs.Empty }); }
            finally { QuestionDialog.Answer = null; }

            CollectionAssert.AreEqual(new[] { "S1-FD" }, shown);
            CollectionAssert.AreEqual(new object[] { "S1", "R1" }, new[] { added.Cells["qc_sys_sample_code"].Value, added.Cells["EDGE_parent_rowID"].Value });
            CollectionAssert.AreEquivalent(new[] { "S2-FD", "" }, Rows("FieldBatchPartner", "").Select(r => r["sys_sample_code"].ToString()));
            Assert.AreEqual("Duplicates", box.Text);
            Assert.AreEqual("Duplicates", new FormOptions(typeof(FieldSampleForm), "EDGE").GetUserOption("BATCH_TITLE"));
        }

        [Test]
        public void FieldSampleFormPreviewsItsPrintDocumentWithoutTheSpmBox()
        {
            Open();
            FieldSampleForm form = Show<FieldSampleForm>("FieldSampleForm", "MW-1");
            Control spm = Field<Control>(form, "_spmWorkUltraExpandableGroupBox");
            // The SPM box is made visible first, so the test can see printing hide it while the
            // preview is open and show it again afterwards.
            spm.Visible = true;
            PrintPreviewDialog preview = null;
            bool spmShown = true;

            Answer(() => Click(form, "ultraToolbarsManager1", "print"), DialogResult.OK, d =>
            {
                // The fill runs on every tick while dialogs are open. ?? keeps the first
                // PrintPreviewDialog seen, and spmShown records the box's state while a dialog is
                // up.
                preview = preview ?? d as PrintPreviewDialog;
                spmShown = spm.Visible;
            });

            // The print document is expected to wrap _mainFlowLayoutPanel.
            Assert.AreSame(Field<Control>(form, "_mainFlowLayoutPanel"), ((SyreRa.EDGE.Extra.Controls.EDGEPrintDocument)preview.Document).Control);
            Assert.IsFalse(spmShown);
            Assert.IsTrue(spm.Visible);
        }

        [Test]
        public void ActivityFormAddsTheSectionsOfTheLocationsCategory()
        {
            AddToEdd(COC);
            // With CASING_COND as the form's activity, MW-3, which carries an alert_purge_criteria
            // value, is expected to add a PURGE_CHECK section after it. MW-1 is expected to show
            // CASING_COND alone.
            SetOption(typeof(ActivityForm), "activity_form", "CASING_COND");
            Open();
            ActivityForm form = Show<ActivityForm>("ActivityForm", "MW-3");
            Control sections = Field<Control>(form, "flowLayoutPanel2");
            // The activities are copied to a list now, because showing MW-1 rebuilds the same
            // panel.
            List<string> category = sections.Controls.OfType<ActivityControl>().Select(a => a.Activity).ToList();

            Show<ActivityForm>("ActivityForm", "MW-1");

            CollectionAssert.AreEqual(new[] { "CASING_COND", "PURGE_CHECK" }, category);
            CollectionAssert.AreEqual(new[] { "CASING_COND" }, sections.Controls.OfType<ActivityControl>().Select(a => a.Activity));
        }

        [Test]
        public void ActivityFormPagesToTheEarlierRecordAfterAHeaderEdit()
        {
            // Two CASING_COND records at MW-1 whose measurement_date text is in the form that
            // _dateQuery is compared with.
            AddToEdd(@"<LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><activity_type>CASING_COND</activity_type><parameter_code>CASING_COND</parameter_code><measurement_date>05/01/2024 10:00:00</measurement_date><record_owner>ActivityForm</record_owner></LocationParameter_v1>
  <LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><activity_type>CASING_COND</activity_type><parameter_code>CASING_COND</parameter_code><measurement_date>06/01/2024 10:00:00</measurement_date><record_owner>ActivityForm</record_owner></LocationParameter_v1>");
            SetOption(typeof(ActivityForm), "activity_form", "CASING_COND");
            Open();
            ActivityForm form = Show<ActivityForm>("ActivityForm", "MW-1");

            // A header field is edited, and then the left button is pressed. The form is expected
            // to land on the earlier record, with its measurement_date text in _dateQuery.
            Field<DataSectionControl>(form, "_generalDataSectionControl").GetControls().Single(c => c.ProxySectionField == "measured_by").ProxyFormControl.Text = "JS";
            Field<Infragistics.Win.Misc.UltraButton>(Field<NavigationControl>(form, "_pageNavigationControl"), "_leftUltraButton").PerformClick();

            Assert.AreEqual("05/01/2024 10:00:00", Field<string>(form, "_dateQuery"));
        }

        [Test]
        public void ActivityFormShowsANewRecordOfTheCategorySectionsAsItsPage()
        {
            AddToEdd(COC);
            Open();
            ActivityForm form = Show<ActivityForm>("ActivityForm", "MW-3");

            // No activity_form option is set here. At MW-3, new is expected to create one
            // PURGE_CHECK record, which becomes the form's header row.
            Click(form, "ultraToolbarsManager1", "new");

            DataRow created = Rows("LocationParameter_v1", "activity_type = 'PURGE_CHECK'").Single();
            Assert.AreSame(created, Field<DataRow>(form, "_headerActivityRow"));
        }

        [Test]
        public void ActivityFormSignsTheShownRecordWithAnAddedSignature()
        {
            AddToEdd(@"<LocationParameter_v1><sys_loc_code>MW-1</sys_loc_code><activity_type>CASING_COND</activity_type><parameter_code>CASING_COND</parameter_code><measurement_date>05/01/2024 10:00:00</measurement_date><record_owner>ActivityForm</record_owner><EDGE_rowID>A1</EDGE_rowID></LocationParameter_v1>");
            SetOption(typeof(ActivityForm), "activity_form", "CASING_COND");
            Open();
            ActivityForm form = Show<ActivityForm>("ActivityForm", "MW-1");

            // A signature is added and signed, and the tab then moves to MW-2 and back. After that
            // the signature must still be bound to row A1 and still be signed.
            Click(form, "ultraToolbarsManager1", "addSignature");
            ucSignature signature = Field<List<ucSignature>>(form, "signatureList").Single();
            Descendants(signature).OfType<Button>().Single(b => b.Name == "Sign").PerformClick();
            Show<ActivityForm>("ActivityForm", "MW-2");
            Show<ActivityForm>("ActivityForm", "MW-1");
            bool bound = signature.DataRow == Rows("LocationParameter_v1", "EDGE_rowID = 'A1'").Single();
            bool signed = signature.IsSigned;
            // Opening again rebuilds the form from the EDD. The reopened signature must show as
            // signed, be enabled, and sit in a container that is visible two levels up.
            Open();
            ucSignature reopened = Field<List<ucSignature>>(Show<ActivityForm>("ActivityForm", "MW-1"), "signatureList").Single();

            Assert.IsTrue(bound);
            Assert.IsTrue(signed);
            Assert.IsTrue(reopened.IsSigned && reopened.Enabled);
            Assert.IsTrue(reopened.Parent.Parent.Visible);
        }

        [Test]
        public void ActivityFormAddsAnActivityOfTheLocation()
        {
            SetOption(typeof(ActivityForm), "activity_form", "CASING_COND");
            Open();
            ActivityForm form = Show<ActivityForm>("ActivityForm", "MW-2");

            // The new activity is expected to take MW-2 from the selected location and its
            // record_owner from the form's name.
            Click(form, "ultraToolbarsManager1", "new");

            DataRow activity = Rows("LocationParameter_v1", "parameter_code = 'CASING_COND' and activity_type = 'CASING_COND'").Single();
            Assert.AreEqual("MW-2", activity["sys_loc_code"]);
            Assert.AreEqual("ActivityForm", activity["record_owner"]);
        }

        [Test]
        public void ActivityExtraFormNewVisitAddsTheDefaultFindingAndPriorities()
        {
            SetOption(typeof(ActivityExtraForm), "activity_form_ex", "LOCK_PRESENT");
            Open();
            ActivityExtraForm form = Show<ActivityExtraForm>("ActivityExtraForm", "MW-1");

            // newForm is expected to add one LOCK_PRESENT visit and one Inspection_Findings row
            // with EDGE_Form_ID F08. It should also add Priority_Categories rows A then B with
            // parent MW-1.
            Click(form, "ultraToolbarsManager1", "newForm");

            Assert.AreEqual(1, Rows("LocationParameter_v1", "parameter_code = 'LOCK_PRESENT' and sys_loc_code = 'MW-1'").Length);
            Assert.AreEqual(1, Rows("Inspection_Findings", "EDGE_Form_ID = 'F08'").Length);
            CollectionAssert.AreEqual(new[] { "A", "B" }, Rows("Priority_Categories", "EDGE_parent_rowID = 'MW-1'").Select(r => r["Priority"]));
        }

        [Test]
        public void ActivityExtraForm2PagesThroughTheVisitsOfTheLocation()
        {
            SetOption(typeof(ActivityExtraForm2), "activity_form_ex", "LOCK_PRESENT");
            Open();
            ActivityExtraForm2 form = Show<ActivityExtraForm2>("ActivityExtraForm2", "MW-2");
            NavigationControl pages = Field<NavigationControl>(form, "navigationControl1");
            // _dateQuery is read before paging. The form is expected to open on the later of the
            // two MW-2 visits, and the left button to move it to the earlier one.
            string last = Field<string>(form, "_dateQuery");

            Field<Infragistics.Win.Misc.UltraButton>(pages, "_leftUltraButton").PerformClick();

            Assert.IsTrue(pages.Visible);
            Assert.AreEqual("2024-06-01", last);
            Assert.AreEqual("2024-05-01", Field<string>(form, "_dateQuery"));
        }

        [Test]
        public void DepthFormAddsAnIntervalThroughDataInputWhichAsksForTheRequiredDepths()
        {
            SetOption(typeof(DepthForm), "DEPTH_SECTION", "drilling_parameter_geo");
            // DEPTH_SECTION names the section, and the option keyed DEPTH_SECTION_ plus that name
            // holds its definition, in the layout DepthGridTests parses.
            SetOption(typeof(DepthForm), "DEPTH_SECTION_drilling_parameter_geo", "100|drilling_parameter_geo|start_depth|End_Depth|Drilling Parameter|-1|sys_loc_code");
            Open();
            DepthForm form = Show<DepthForm>("DepthForm", "MW-1");
            // The grid's add button is the first UltraButton whose Tag is a FormatSection.
            Control add = Descendants(Field<DepthGridControl>(form, "_depthGridControl"))
                .OfType<Infragistics.Win.Misc.UltraButton>().First(b => b.Tag is DepthGridControl.FormatSection);
            // step counts the ticks that find DataInput, so only the first one presses
            // _closeButton.
            int step = 0;

            // The dialog is saved with its depths empty (its message is answered), then closed with Delete.
            Answer(() => ((Infragistics.Win.Misc.UltraButton)add).PerformClick(), DialogResult.OK, d =>
            {
                if (d is DataInput && step++ == 0)
                    d.BeginInvoke((Action)(() => d.Controls.Find("_closeButton", true).OfType<Button>().Single().PerformClick()));
                else if (d is DataInput && _messages.Any(m => m.Contains("required")))
                    d.DialogResult = DialogResult.Abort;
            }, d => !(d is DataInput));

            Assert.That(_messages, Has.Some.StartsWith("Missing required fields"));
            // The aborted dialog must leave no drilling_parameter_geo row.
            Assert.AreEqual(0, Rows("drilling_parameter_geo", "").Length);
        }

        /// <summary>
        /// Depth-first: every control below control, each listed before its own children.
        /// </summary>
        private static IEnumerable<Control> Descendants(Control control) => control.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Descendants(c)));

        [Test]
        public void FacilityParameterFormAddsAParameterOfTheSelectedTask()
        {
            AddToEdd("<Facility_ReadOnly><facility_code>FAC1</facility_code></Facility_ReadOnly>");
            Open();
            // The task is chosen before the form is shown. The new parameter is expected to carry
            // task_code T1, and the form to show FAC1, the only Facility_ReadOnly row.
            _main.GetTaskChooser().SelectTask("T1");
            FacilityParameterForm form = Show<FacilityParameterForm>("FacilityParameterForm");

            Click(form, "ultraToolbarsManager1", "new");

            DataRow parameter = Rows("Facility_Parameter", "param_code = 'FLOW_METER'").Single();
            Assert.AreEqual("T1", parameter["task_code"]);
            Assert.AreEqual("FAC1", Field<DataSectionControl>(form, "dataSectionControl1").GetControls().Single(p => p.ProxySectionField == "facility_code").ProxyFormControl.Text);
        }

        [Test]
        public void FieldResultsSummaryShowsTheResultsOfAllSamples()
        {
            Open();
            FieldResultsSummary form = Show<FieldResultsSummary>("FieldResultsSummary", "MW-1");

            ucFieldChemistry chemistry = Field<ucFieldChemistry>(form, "ucFieldChemistry1");

            // Results from both the MW-1 and MW-2 samples are expected, although only MW-1 is
            // selected.
            CollectionAssert.AreEquivalent(new[] { "7.1", "6.4" }, chemistry.GetChemistryGrid().Rows.Select(r => chemistry.GetProxy().GetValueFromRowMaster(r, "result_value").ToString()));
        }
    }
}
