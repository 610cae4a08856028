/*
 * Tests the helpers of the custom forms without the host window, on the format that FormatFixture
 * reopens for each test. The helpers covered are building a sample from a planned row, choosing
 * which locations get a new record, storing user and signature options, and parsing, merging and
 * writing the section layout strings. The STA apartment is needed because the tests create
 * WinForms controls and dialogs.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using EDGE.CustomForms.Forms.Dialogs;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using EDGE.CustomForms.Models;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Tests
{
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class HelperTests : FormatFixture
    {
        [Test]
        public void SampleFromAPlannedRowTakesTheMappedValues()
        {
            DataTable planned = new DataTable("SampleSPM");
            foreach (string column in new[] { "sys_sample_code", "sys_loc_code", "scheduled_task_code", "matrix_code", "sample_type_code" })
            {
                planned.Columns.Add(column);
            }
            // Values are given in column order, so the planned row is S-1, MW-1, T-1, WG, N.
            DataRow spm = planned.Rows.Add("S-1", "MW-1", "T-1", "WG", "N");

            // The multi-sample mapping sends scheduled_task_code to task_code and matrix_code to
            // sample_matrix_code. Other columns keep their names, as the assertion below pairs
            // them.
            DataRow sample = SPMHelper.CreateRowFromSPM(spm, Format, "FieldSample_v1", SPMHelper.ReturnMultiSampleSPMMapping());

            CollectionAssert.AreEqual(new object[] { "S-1", "MW-1", "T-1", "WG", "N" },
                new[] { "sys_sample_code", "sys_loc_code", "task_code", "sample_matrix_code", "sample_type_code" }.Select(c => sample[c]));
            // The created row also gets a row id, and it belongs to the format's FieldSample_v1
            // table rather than a copy.
            Assert.IsNotEmpty(sample["EDGE_rowID"].ToString());
            Assert.AreSame(Format.Edd.Tables["FieldSample_v1"], sample.Table);
        }

        /// <summary>
        /// MW-1 already has a sample, MW-2 and MW-3 are free, and MW-3 is the selected location. So
        /// Next gives the first free location MW-2, Selected gives MW-3, All gives both free ones,
        /// and Cancel gives none.
        /// </summary>
        [TestCase("Next", new[] { "MW-2" })]
        [TestCase("Selected", new[] { "MW-3" })]
        [TestCase("All", new[] { "MW-2", "MW-3" })]
        [TestCase("Cancel", new string[0])]
        public void FindLocationsToCreatePicksTheLocationsTheUserChooses(string answer, string[] expected)
        {
            foreach (string code in new[] { "MW-1", "MW-2", "MW-3" })
            {
                AddRow("Location_v1", "sys_loc_code", code);
            }
            AddRow("FieldSample_v1", "sys_loc_code", "MW-1", "sys_sample_code", "S-1");
            ucLocationChooserList chooser = new ucLocationChooserList();
            chooser.SetLocations(Format.Edd.Tables["Location_v1"].Select(), "sys_loc_code");
            chooser.SelectLocation("MW-3");

            // Registered before the call because the dialog is modal and FindLocationsToCreate
            // blocks until one of its buttons is pressed.
            AnswerDialog<MessageDialog>(answer);
            List<DataRow> rows = Helpers.Forms.FindLocationsToCreate(null, Format, chooser, "Location_v1", "sys_loc_code", "FieldSample_v1");

            CollectionAssert.AreEqual(expected, rows.Select(r => r["sys_loc_code"]));
        }

        [Test]
        public void FindLocationsToCreateTakesAFreeLocationWhoseCodeHasAnApostrophe()
        {
            // Codes with an apostrophe must survive any filter expression built from them, where a
            // single quote ends a string literal.
            AddRow("Location_v1", "sys_loc_code", "O'NEIL-1");
            AddRow("Location_v1", "sys_loc_code", "O'NEIL-2");
            AddRow("FieldSample_v1", "sys_loc_code", "O'NEIL-1", "sys_sample_code", "S-1");
            ucLocationChooserList chooser = new ucLocationChooserList();
            chooser.SetLocations(Format.Edd.Tables["Location_v1"].Select(), "sys_loc_code");
            chooser.SelectLocation("O'NEIL-2");

            // No dialog answer is registered. The call is expected to return the selected free
            // location without showing the choice dialog.
            List<DataRow> rows = Helpers.Forms.FindLocationsToCreate(null, Format, chooser, "Location_v1", "sys_loc_code", "FieldSample_v1");

            CollectionAssert.AreEqual(new[] { "O'NEIL-2" }, rows.Select(r => r["sys_loc_code"]));
        }

        [Test]
        public void OptionsAreReadBackAfterTheFormIsRecreated()
        {
            // Options are stored under the form type and the second argument. A second instance
            // with the same pair reads back what the first one stored.
            FormOptions options = new FormOptions(typeof(HelperTests), "EDGE");
            SignatureOptions signatures = new SignatureOptions(options, "sig_a", "sig_b");
            options.SetUserOption("LAYOUT", "Location_v1|Location|sys_loc_code¬Code");
            signatures.Signature1Name = "Sampler";
            // The visibility index is zero-based: index 1 sets Signature2Visable. Likewise,
            // getSignatureName(0) reads Signature1Name.
            signatures.setSignatureVisible(1, true);

            FormOptions reopened = new FormOptions(typeof(HelperTests), "EDGE");
            SignatureOptions reread = new SignatureOptions(reopened, "sig_a", "sig_b");

            Assert.AreEqual("Location_v1|Location|sys_loc_code¬Code", reopened.GetUserOption("LAYOUT"));
            Assert.AreEqual("Sampler", reread.getSignatureName(0));
            Assert.IsTrue(reread.Signature2Visable);
            // An instance created without the second argument does not see the value stored under
            // "EDGE".
            Assert.AreEqual("", new FormOptions(typeof(HelperTests)).GetUserOption("LAYOUT"));
        }

        [Test]
        public void AnUnknownOrRemovedOptionReadsEmpty()
        {
            FormOptions options = new FormOptions(typeof(HelperTests), "EDGE");
            options.SetUserOption("KEY", "value");
            // Setting null removes the option, so it then reads "" as an option that was never set
            // does.
            options.SetUserOption("KEY", null);

            Assert.AreEqual("", options.GetUserOption("KEY"));
            Assert.AreEqual("", options.GetUserOption("NEVER_SET"));
        }

        /// <summary>
        /// A section string is name|display name|, then column¬caption pairs. Empty pairs are
        /// skipped ("a¬A¬¬b¬B¬¬" gives a and b), a column without a caption uses its own name
        /// ("a¬A¬b" gives captions A,b), and an empty list parses to no columns.
        /// </summary>
        [TestCase("T|Title|a¬A¬b¬B", "a,b", "A,B")]
        [TestCase("T|Title|a¬A¬¬b¬B¬¬", "a,b", "A,B")]
        [TestCase("T|Title|a¬A¬b", "a,b", "A,b")]
        [TestCase("T|Title|", "", "")]
        public void SectionStringsParseToColumnsAndCaptions(string text, string columns, string captions)
        {
            DataSection section;
            Assert.IsTrue(DataSection.Parse(text, out section));
            Assert.AreEqual("T", section.SectionName);
            Assert.AreEqual("Title", section.DisplayName);
            Assert.AreEqual(columns, string.Join(",", section.Columns.Select(c => c.ColumnName)));
            Assert.AreEqual(captions, string.Join(",", section.Columns.Select(c => c.DisplayName)));
        }

        /// <summary>
        /// Null, empty, a string without a pipe, and an empty section name all fail, and both
        /// parsers leave the section null.
        /// </summary>
        [TestCase(null)]
        [TestCase("")]
        [TestCase("NoTitle")]
        [TestCase("|Title|a¬A")]
        public void UnusableSectionStringsDoNotParse(string text)
        {
            DataSection section;
            Assert.IsFalse(DataSection.Parse(text, out section));
            Assert.IsFalse(DataSection.ParseProperties(text, out section));
            Assert.IsNull(section);
        }

        [Test]
        public void PropertiesMergeOntoTheLayoutAndRoundTrip()
        {
            DataSection layout;
            DataSection properties;
            DataSection.Parse("T|Title|a¬A¬b¬B", out layout);
            // The properties string pairs a column with a default override: b gets 5 and c gets an
            // empty one. c is not a column of the layout.
            DataSection.ParseProperties("T|Title|b¬5¬c¬", out properties);

            DataSection merged = DataSection.MergeDataSections(layout, properties);
            DataSection again;
            DataSection.ParseProperties(merged.PropertyString(), out again);

            // After the merge, the layout's columns a and b carry the overrides "" and "5".
            // ToString still writes only the layout, unchanged.
            Assert.AreEqual(new[] { "", "5" }, merged.Columns.Select(c => c.DefaultOverride.ToString()));
            Assert.AreEqual("T|Title|a¬A¬b¬B", merged.ToString());
            // The properties written by PropertyString and parsed again hold b and c but not a, so
            // c is kept although the layout has no such column.
            Assert.AreEqual(new[] { "b=5", "c=" }, again.PropertyColumns.Select(c => c.ColumnName + "=" + c.DefaultOverride));
        }
    }
}
