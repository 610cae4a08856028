/*
 * Checks that the configuration form's format-section grid splits a column's edp:lookup into a
 * lookup table and a lookup column. SetUp writes the format folder, adds a location_type element
 * carrying that attribute to the schema, opens it through the Main singleton and attaches
 * FormatInfo from ConfigurationToolTests. TearDown detaches the format and deletes the folder. The
 * test does its work from the form's Shown event, reading private controls by reflection. STA
 * apartment is set because WinForms controls need it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Windows.Forms;
using EDGE_Configuration.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;

namespace EDGE_Configuration.Tests
{
    /// <summary>
    /// The configuration tool's jobs that rest on the data-engine stand-in, run as the host's tools menu does
    /// on the small format with one column that takes its lookup from the reference values (edp:lookup).
    /// </summary>
    [TestFixture, Apartment(ApartmentState.STA)]
    public class StandInFaultsTests
    {
        /// <summary>
        /// Path of the schema inside the per-test folder; TearDown deletes that file's parent
        /// directory.
        /// </summary>
        private string _schema;

        [SetUp]
        public void SetUp()
        {
            _schema = FormatFolder.Write();
            // Inserts location_type just before remark inside FieldSample. remark occurs once in
            // the schema, so only one element is added, and the edp prefix is already declared on
            // the schema root.
            File.WriteAllText(_schema, FormatFolder.Schema.Replace(@"<xs:element name=""remark""",
                @"<xs:element name=""location_type"" type=""xs:string"" minOccurs=""0"" edp:lookup=""rt_location_type.location_type_code"" /><xs:element name=""remark"""));
            Main main = Main.GetInstance();
            // The tab list is cleared both before and after opening, so it ends empty whatever the
            // singleton held or OpenFormat added.
            main.GetTabs().Clear();
            main.OpenFormat(_schema);
            main.GetFormat().FormatInfo = ConfigurationToolTests.FormatInfo();
            main.GetTabs().Clear();
        }

        [TearDown]
        public void TearDown()
        {
            // Main is a single shared instance, so the format is detached to keep it from leaking
            // into the next test.
            Main.GetInstance().SetFormat(null);
            // An IOException while deleting is swallowed so cleanup cannot fail the test.
            try { Directory.Delete(Path.GetDirectoryName(_schema), true); } catch (IOException) { }
        }

        [Test]
        public void FormatSection_ColumnShowsItsLookupFromTheReferenceValues()
        {
            string[] shown = null;
            ConfigurationForm form = new ConfigurationForm();
            // The checks run once the form is on screen. Setting DialogResult to Cancel at the end
            // closes a modal form so that Execute can return.
            form.Shown += (s, e) =>
            {
                UltraTree tree = Field<UltraTree>(form, "_categoryUltraTree");
                // Selecting FieldSample under FormatSections fills the format grid. DoEvents then
                // lets pending messages run before the rows are read.
                tree.SelectedNode = tree.Nodes["FormatSections"].Nodes["Format_FieldSample"];
                UltraGrid grid = Field<UltraGrid>(form, "_formatUltraGrid");
                Application.DoEvents();
                UltraGridRow row = grid.Rows.First(x => x.Cells["name"].Text == "location_type");
                shown = new[] { row.Cells["lookup"].Text, row.Cells["lookupcolumn"].Text };
                form.DialogResult = DialogResult.Cancel;
            };
            form.Execute();
            form.Dispose();
            // The expected pair is the edp:lookup value split at its dot.
            Assert.That(shown, Is.EqualTo(new[] { "rt_location_type", "location_type_code" }));
        }

        /// <summary>
        /// Reads a private instance field of the form by name; a misspelled name gives a null
        /// FieldInfo and the call throws.
        /// </summary>
        private static T Field<T>(ConfigurationForm form, string name) => (T)typeof(ConfigurationForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
    }
}
