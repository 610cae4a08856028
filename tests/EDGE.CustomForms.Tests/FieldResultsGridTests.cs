/*
 * Drives the host's main window end to end. It writes an EDD to a fresh temp folder, opens the
 * shipped format and that EDD, and shows FieldSampleForm for MW-1. It then reaches the results
 * grid through private fields, edits one cell and saves to a second file, whose FieldResults_v1
 * rows are checked. SetUp deletes settings.xml beside the test assembly before each test, and
 * TearDown closes the EDD before removing the folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using Infragistics.Win.UltraWinGrid;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Tests
{
    /// <summary>The field results grid of FieldSampleForm in the host: one column per shown analyte, edits going to FieldResults_v1.</summary>
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class FieldResultsGridTests
    {
        /// <summary>
        /// One sample S1 has three results spread over two method analyte groups. The grid is
        /// expected to show one column per cas_rn, with that result's value in row 0.
        /// </summary>
        private const string EDD = @"<?xml version=""1.0"" standalone=""yes""?>
<EDGE>
  <Task_v1><task_code>T1</task_code></Task_v1>
  <Location_v1><sys_loc_code>MW-1</sys_loc_code></Location_v1>
  <FieldSample_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><task_code>T1</task_code><EDGE_rowID>R1</EDGE_rowID></FieldSample_v1>
  <FieldResults_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>FIELD_PARAMS</method_analyte_group_code><cas_rn>PH</cas_rn><result_value>7.1</result_value></FieldResults_v1>
  <FieldResults_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>FIELD_PARAMS</method_analyte_group_code><cas_rn>COLOR</cas_rn><result_value>clear</result_value></FieldResults_v1>
  <FieldResults_v1><sys_loc_code>MW-1</sys_loc_code><sys_sample_code>S1</sys_sample_code><method_analyte_group_code>Alkalinity</method_analyte_group_code><cas_rn>ALK</cas_rn><result_value>120</result_value></FieldResults_v1>
</EDGE>";

        private string _dir;

        [SetUp]
        public void WriteEdd()
        {
            // A random subfolder keeps each test's files apart; TearDown deletes it recursively.
            _dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(_dir);
            File.WriteAllText(Path.Combine(_dir, "edd.xml"), EDD);
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
        }

        [TearDown]
        public void CloseEdd()
        {
            // The EDD is closed before its folder is deleted, so the next test opens its own file
            // into the same Main instance.
            Main.GetInstance().CloseEdd();
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Reads a private instance field declared on owner's own runtime type. It does not search
        /// base classes, and a wrong name ends in a NullReferenceException.
        /// </summary>
        private static T Field<T>(object owner, string name) => (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);

        [Test]
        public void ResultsGridShowsOneColumnPerAnalyteAndAnEditIsSavedInTheResultRow()
        {
            Main main = Main.GetInstance();
            main.Show();
            main.OpenFormat(Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd"));
            main.OpenEdd(Path.Combine(_dir, "edd.xml"));
            main.ShowTab("FieldSampleForm");
            main.GetLocationChooser().SelectLocations("MW-1");
            // DoEvents lets the location selection queued on the message loop run before the form
            // is looked up.
            Application.DoEvents();
            FieldSampleForm form = (FieldSampleForm)main.GetTabs().Single(t => t.Name == "FieldSampleForm").Form;
            UltraGrid grid = Field<UltraGrid>(Field<FieldResultsAutoSize>(form, "_fieldResultsControl1"), "_resultUltraGrid");
            Application.DoEvents();

            // The UltraGrid is expected to host exactly one DataGridView child, which the test
            // reads and edits directly.
            DataGridView view = grid.Controls.OfType<DataGridView>().Single();
            // Only visible columns are kept, keyed by header text, with row 0's formatted value.
            // Two visible columns with the same header would make ToDictionary throw.
            var shown = view.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).ToDictionary(c => c.HeaderText, c => view[c.Index, 0].FormattedValue?.ToString());
            CollectionAssert.IsSubsetOf(new[] { "PH", "COLOR", "ALK" }, shown.Keys);
            Assert.AreEqual(new[] { "7.1", "clear", "120" }, new[] { shown["PH"], shown["COLOR"], shown["ALK"] });

            DataGridViewColumn ph = view.Columns.Cast<DataGridViewColumn>().Single(c => c.Visible && c.HeaderText == "PH");
            // The cell is made current before its value is set, as a user's edit would be.
            // DoEvents then lets the change reach the result row before SaveEdd writes the file.
            view.CurrentCell = view[ph.Index, 0];
            view[ph.Index, 0].Value = "7.3";
            Application.DoEvents();
            main.SaveEdd(Path.Combine(_dir, "saved.xml"));

            var saved = System.Xml.Linq.XElement.Load(Path.Combine(_dir, "saved.xml")).Elements("FieldResults_v1").Select(r => (string)r.Element("cas_rn") + "=" + (string)r.Element("result_value"));
            // All three results must still be saved, and only PH changes, from 7.1 to 7.3.
            CollectionAssert.AreEquivalent(new[] { "PH=7.3", "COLOR=clear", "ALK=120" }, saved);
        }
    }
}
