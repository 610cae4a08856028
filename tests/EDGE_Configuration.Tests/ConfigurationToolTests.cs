/*
 * These tests drive the configuration dialog end to end on a small format written fresh for each
 * test. SetUp opens that format in the host's single main form, installs two tabs and routes
 * message boxes and question prompts through queues. Each test runs the dialog through Run or
 * RunFromToolsMenu, which perform the actions once the dialog is visible and rethrow any failure
 * afterwards. The helpers reach private controls and methods by reflection and click or edit them.
 * Results are checked on the in-memory config and on the files the dialog writes. The two
 * migration tests run the host program in an application domain of its own and read its messages
 * back through domain data.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using EDGE_Configuration.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTree;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Helpers;

namespace EDGE_Configuration.Tests
{
    /// <summary>
    /// Runs the configuration tool as the host's tools menu does (new ConfigurationForm, Execute) on a small format, and
    /// acts in the shown dialog; questions are answered through the host's message helper and question dialog.
    /// </summary>
    [TestFixture, Apartment(ApartmentState.STA)]
    public class ConfigurationToolTests
    {
        /// <summary>
        /// Path of the schema written by FormatFolder.Write; its folder (_dir) holds every format
        /// file the tests read and check.
        /// </summary>
        private string _schema;
        private string _dir;
        /// <summary>
        /// Every text passed to the message helper during a test, in order; tests assert that it is
        /// empty, on its count or on its last entry.
        /// </summary>
        private readonly List<string> _messages = new List<string>();
        /// <summary>
        /// Answers for the message helper, taken first in, first out; when the queue is empty the
        /// hook falls back to a default answer.
        /// </summary>
        private readonly Queue<DialogResult> _answers = new Queue<DialogResult>();
        /// <summary>
        /// Texts returned by the question dialog, one per question; a test must enqueue as many
        /// texts as the dialog asks for, because Dequeue on an empty queue throws.
        /// </summary>
        private readonly Queue<string> _texts = new Queue<string>();

        [SetUp]
        public void SetUp()
        {
            // The format is written again for each test, so no test sees another's edits; TearDown
            // deletes the folder.
            _schema = FormatFolder.Write();
            _dir = Path.GetDirectoryName(_schema);
            _messages.Clear();
            _answers.Clear();
            _texts.Clear();
            // The hook records the text and then answers. Example: with no queued answer, YesNo
            // buttons get Yes and OKCancel buttons get OK.
            MessageBoxHelper.Answer = (text, buttons) =>
            {
                _messages.Add(text);
                return _answers.Count > 0 ? _answers.Dequeue() : buttons == MessageBoxButtons.OK || buttons == MessageBoxButtons.OKCancel ? DialogResult.OK : DialogResult.Yes;
            };
            // The question's message is ignored; only the queued text is returned.
            QuestionDialog.Answer = message => _texts.Dequeue();
            Main main = Main.GetInstance();
            // The tabs are cleared before OpenFormat and again after it, so that afterwards the
            // list holds only TabA and TabB.
            main.GetTabs().Clear();
            main.OpenFormat(_schema);
            // Replaces the plug-in information with a proxy that answers "Location" for the
            // location table key and the table file.
            main.GetFormat().FormatInfo = FormatInfo();
            main.GetTabs().Clear();
            main.GetTabs().Add(Tab("TabA"));
            main.GetTabs().Add(Tab("TabB"));
        }

        [TearDown]
        public void TearDown()
        {
            // Resetting the hooks keeps later tests, and code in the same process, from reaching
            // this fixture's queues.
            MessageBoxHelper.Answer = null;
            QuestionDialog.Answer = null;
            Main.GetInstance().SetFormat(null);
            // An IOException, for example from a file still held open, leaves the folder behind
            // rather than failing the test.
            try { Directory.Delete(_dir, true); } catch (IOException) { }
        }

        /// <summary>
        /// Config is read through the current format on each access, so after the tool reopens the
        /// format it returns the new format's config.
        /// </summary>
        private static FormatConfig Config => Main.GetInstance().GetFormat().Config;

        private string FilePath(string name) => Path.Combine(_dir, name);

        [Test]
        public void TabSettingsAreSavedAndTheReopenedFormatShowsThem()
        {
            // Kept so the test can check that saving and closing from the menu replaced the open
            // format object.
            Format before = Main.GetInstance().GetFormat();
            RunFromToolsMenu(f =>
            {
                Select(f, "Tabs");
                // The row is looked up by tab name; indexing with [0] throws if no such row
                // exists.
                DataRow row = Table(f, "ultraGrid1").Select("Name = 'TabA'")[0];
                row["Tab Caption"] = "Alpha";
                row["Form Title"] = "Alpha form";
                row["Available"] = false;
                // The location types are given as one comma-separated string, and GetTabHoleTypes
                // is expected to return that string unchanged.
                row["Location Type"] = "MW,SB";
                Click(f, "_saveUltraButton");
                Click(f, "_closeUltraButton");
            });
            // No message at all, so neither the save nor the close asked a question or showed an
            // error.
            CollectionAssert.IsEmpty(_messages);
            Assert.AreNotSame(before, Main.GetInstance().GetFormat());
            Assert.AreEqual("Alpha", Config.GetTabCaption("TabA"));
            Assert.AreEqual("Alpha form", Config.GetFormTitleCaption("TabA"));
            Assert.IsFalse(Config.GetTabAvaliablility("TabA"));
            Assert.AreEqual("MW,SB", Config.GetTabHoleTypes("TabA"));
            // TabB was not edited, so its caption is expected to stay its name.
            Assert.AreEqual("TabB", Config.GetTabCaption("TabB"));
        }

        [Test]
        public void CustomCaptionIsSavedAndReadBack()
        {
            Run(f =>
            {
                Select(f, "Captions");
                DataTable captions = Table(f, "ultraGrid2");
                // The captions grid must list exactly one row per member of the CustomCaption
                // enum, in any order.
                CollectionAssert.AreEquivalent(Enum.GetNames(typeof(FormatConfig.CustomCaption)), captions.Rows.Cast<DataRow>().Select(r => r["Default"]));
                captions.Select("Default = 'Location'")[0]["Custom"] = "Well";
                Click(f, "_saveUltraButton");
                Click(f, "_closeUltraButton");
            });
            Assert.AreEqual("Well", Config.GetCustomCaption("Location"));
            // A new FormatConfig reads the file, which proves the caption was written to disk and
            // not only held in memory.
            Assert.AreEqual("Well", new FormatConfig(FilePath("TestFmt_Config.xml")).GetCustomCaption("Location"));
        }

        [Test]
        public void ColumnSettingsAndLookupRules()
        {
            Run(f =>
            {
                SelectFormatTable(f, "FieldSample");
                UltraGrid grid = Field<UltraGrid>(f, "_formatUltraGrid");
                Row(grid, "remark").Cells["caption"].Value = "Remark!";
                Row(grid, "remark").Cells["required"].Value = true;
                // The grid shows the EDD's default "none"; the saved file later has no default for
                // this column.
                Assert.AreEqual("none", Row(grid, "remark").Cells["default"].Text, "EDD default shown");
                Row(grid, "sys_sample_code").Cells["default"].Value = "S-1";
                Assert.AreEqual("yes_no", Row(grid, "sample_type").Cells["lookup"].Text, "EDD enumeration shown as lookup");

                // Edit goes through a cell click as a user would; an rt_ lookup with no lookup
                // column makes the save fail with a message that names the table and the column.
                Edit(grid, "sample_type", "lookup", "rt_location_type");
                Click(f, "_saveUltraButton");
                StringAssert.Contains("FieldSample - sample_type", _messages.Last(), "rt_ lookup without a lookup column is refused");
                Edit(grid, "sample_type", "lookupcolumn", "location_type_code");
                Click(f, "_saveUltraButton");

                // After toolStripButton2 every row's visible value is false; toolStripButton1 is
                // clicked before only remark is set to hidden, which the saved file then shows.
                Click(f, "toolStripButton2");
                Assert.IsTrue(((DataTable)grid.DataSource).Rows.Cast<DataRow>().All(r => !Convert.ToBoolean(r["visible"])));
                Click(f, "toolStripButton1");
                Row(grid, "remark").Cells["visible"].Value = false;

                // Choosing "_blank" as a lookup empties the row's lookup column.
                Edit(grid, "sys_sample_code", "lookup", "_blank");
                Assert.AreEqual("", Row(grid, "sys_sample_code").Cells["lookupcolumn"].Text);
                // Choosing "(default)" brings back the EDD's lookup, and nothing is saved as the
                // format's own lookup.
                Edit(grid, "sample_type", "lookup", "(default)");
                Assert.AreEqual("yes_no", Row(grid, "sample_type").Cells["lookup"].Text);
                Click(f, "_saveUltraButton");
                Click(f, "_closeUltraButton");
            });
            DataTable saved = new FormatConfig(FilePath("TestFmt_Config.xml")).Tables["FieldSample"];
            DataRow remark = saved.Select("name = 'remark'")[0];
            Assert.AreEqual("Remark!", remark["caption"]);
            // Compared through ToString, so the check holds whether the column stores booleans or
            // strings.
            Assert.AreEqual("False", remark["visible"].ToString());
            Assert.AreEqual("True", remark["required"].ToString());
            Assert.AreEqual(DBNull.Value, remark["default"], "the EDD default is not written as the format's own");
            Assert.AreEqual("S-1", saved.Select("name = 'sys_sample_code'")[0]["default"]);
            Assert.AreEqual(DBNull.Value, saved.Select("name = 'sample_type'")[0]["lookup"], "(default) leaves the EDD lookup");
        }

        [Test]
        public void LocationFileSettingsOfATableAreSaved()
        {
            Run(f =>
            {
                SelectFormatTable(f, "FieldSample");
                Field<UltraCheckEditor>(f, "ultraCheckEditor1").Checked = true;
                Field<UltraTextEditor>(f, "ultraTextEditor2").Text = "PHOTO";
                Field<UltraComboEditor>(f, "ultraComboEditor4").Text = "sys_sample_code";
                Field<UltraComboEditor>(f, "ultraComboEditor1").Text = "remark";
                Field<UltraTextEditor>(f, "ultraTextEditor3").Text = "*.jpg";
                UltraOptionSet monitor = Field<UltraOptionSet>(f, "ultraOptionSet3");
                // With the first option of the monitor set chosen, monitoring is expected to read
                // back as true.
                monitor.CheckedItem = monitor.Items[0];
                Click(f, "_saveUltraButton");
                Click(f, "_closeUltraButton");
            });
            Assert.IsTrue(Config.GetFormatFileEnabled("FieldSample"));
            Assert.AreEqual("PHOTO", Config.GetFormatFilePlaceType("FieldSample"));
            Assert.AreEqual("sys_sample_code", Config.GetFormatFilePlaceCode("FieldSample"));
            Assert.AreEqual("remark", Config.GetFormatFilePlaceSubCode("FieldSample"));
            Assert.AreEqual("*.jpg", Config.GetFormatFilePlaceFilter("FieldSample"));
            Assert.IsTrue(Config.GetFormatFileMonitor("FieldSample"));
        }

        [Test]
        public void EnumerationsAreEditedAndSaved()
        {
            Run(f =>
            {
                Select(f, "Enum_colour");
                UltraListView list = Field<UltraListView>(f, "_enumUltraListView");
                // The add button asks for the new value through the question dialog, so the text
                // is queued before the click.
                _texts.Enqueue("white");
                Click(f, "_addEnumUltraButton");
                // The colour type starts with red, green and blue. After adding white, renaming
                // green to lime and deleting red, the two unnamed buttons reorder the list, and
                // the assertion fixes the order that results.
                SelectItem(list, "green");
                _texts.Enqueue("lime");
                Click(f, "_editEnumUltraButton");
                SelectItem(list, "red");
                Click(f, "_deleteEnumUltraButton");
                SelectItem(list, "white");
                Click(f, "ultraButton2");
                SelectItem(list, "lime");
                Click(f, "ultraButton1");
                CollectionAssert.AreEqual(new[] { "white", "lime", "blue" }, list.Items.Select(i => i.Value));
                Field<UltraCheckEditor>(f, "_separatorUltraCheckEditor").Checked = true;
                Field<UltraTextEditor>(f, "_separatorUltraTextEditor").Text = "-";

                Select(f, "Enum_ConvertKeyFieldsToUpper");
                SelectItem(list, "N");
                Click(f, "_deleteEnumUltraButton");
                // Deleting from ConvertKeyFieldsToUpper is refused, so Y and N both stay; the
                // saved file is checked for them as well.
                Assert.AreEqual(2, list.Items.Count, "the locked type keeps its values");

                Select(f, "Enum");
                // A new type asks for its name and then its maximum length, so the two texts are
                // queued in that order.
                _texts.Enqueue("size");
                _texts.Enqueue("12");
                Click(f, "newButton");
                Click(f, "_saveUltraButton");
                Click(f, "_closeUltraButton");
            });
            XNamespace xs = "http://www.w3.org/2001/XMLSchema";
            XDocument doc = XDocument.Load(FilePath("TestFmt-enum.xml"));
            // Finds the one simpleType with the given name (Single throws if there is none or more
            // than one) and returns its enumeration facets.
            Func<string, IEnumerable<XElement>> facets = name => doc.Root.Elements(xs + "simpleType").Single(t => (string)t.Attribute("name") == name).Descendants(xs + "enumeration");
            CollectionAssert.AreEqual(new[] { "white", "lime", "blue" }, facets("colour").Select(e => (string)e.Attribute("value")));
            // The separator is saved as an attribute of the type's first enumeration, in a
            // namespace of the format's own.
            Assert.AreEqual("-", (string)facets("colour").First().Attribute(XNamespace.Get("http://www.syrera.com/support/edp/ff") + "separator"));
            CollectionAssert.AreEqual(new[] { "Y", "N" }, facets("ConvertKeyFieldsToUpper").Select(e => (string)e.Attribute("value")));
            // The new type "size" is saved with a maxLength facet of 12 instead of enumerations.
            Assert.AreEqual("12", (string)doc.Root.Elements(xs + "simpleType").Single(t => (string)t.Attribute("name") == "size").Descendants(xs + "maxLength").Single().Attribute("value"));
        }

        [Test]
        public void MergeEnumFileAndReplaceConfigFile()
        {
            string other = Path.Combine(_dir, "other");
            Directory.CreateDirectory(other);
            // The file to merge renames the value red to pink and the type yes_no to shape, so
            // both changes must show up in the current file after the merge.
            File.WriteAllText(Path.Combine(other, "TestFmt-enum.xml"), FormatFolder.Enums.Replace("\"red\"", "\"pink\"").Replace("yes_no", "shape"));
            // An old config in version 6.3 whose tab name "Field Samples" has no prefix; after the
            // migration the file is expected in version 6.4 with "TabFieldSamples", and a .old
            // copy of each replaced file is kept.
            File.WriteAllText(Path.Combine(other, "TestFmt_Config.xml"), "<Config version=\"6.3\"><ITab><name>Field Samples</name><caption>Samples</caption><visible>false</visible></ITab></Config>");
            Run(f =>
            {
                // initializeEnumMerge is private and is reached by reflection; it returns whether
                // the merge took place.
                Assert.IsTrue((bool)Call(f, "initializeEnumMerge", Path.Combine(other, "TestFmt-enum.xml")));
                Assert.IsTrue(f.MigrateConfigFile(Path.Combine(other, "TestFmt_Config.xml")));
                Click(f, "_closeUltraButton");
            });
            XDocument enums = XDocument.Load(FilePath("TestFmt-enum.xml"));
            StringAssert.Contains("pink", enums.ToString());
            StringAssert.Contains("name=\"shape\"", enums.ToString());
            Assert.IsTrue(File.Exists(FilePath("TestFmt-enum.xml.old")));
            Assert.IsTrue(File.Exists(FilePath("TestFmt_Config.xml.old")));
            XDocument config = XDocument.Load(FilePath("TestFmt_Config.xml"));
            Assert.AreEqual("6.4", (string)config.Root.Attribute("version"));
            Assert.AreEqual("TabFieldSamples", config.Root.Element("ITab").Element("name").Value);
        }

        [Test]
        public void ConfigImportedIntoAFormatWithoutAConfigFile()
        {
            string other = Path.Combine(_dir, "other");
            Directory.CreateDirectory(other);
            File.WriteAllText(Path.Combine(other, "TestFmt_Config.xml"), "<Config version=\"6.4\"><ITab><name>TabFieldSamples</name></ITab></Config>");
            // With no config file in the format folder, the migration is expected to create one
            // from the imported file.
            File.Delete(FilePath("TestFmt_Config.xml"));
            Run(f =>
            {
                Assert.IsTrue(f.MigrateConfigFile(Path.Combine(other, "TestFmt_Config.xml")));
                Click(f, "_closeUltraButton");
            });
            Assert.AreEqual("TabFieldSamples", XDocument.Load(FilePath("TestFmt_Config.xml")).Root.Element("ITab").Element("name").Value);
        }

        [Test]
        public void MergeKeepsTheFirstSchemaHeaderAttribute()
        {
            // Only the current file carries an id on its schema root; after the merge that
            // attribute must still be there.
            File.WriteAllText(FilePath("TestFmt-enum.xml"), FormatFolder.Enums.Replace("<xs:schema ", "<xs:schema id=\"TestEnums\" "));
            File.WriteAllText(FilePath("merge-enum.xml"), FormatFolder.Enums);
            Run(f =>
            {
                Assert.IsTrue((bool)Call(f, "initializeEnumMerge", FilePath("merge-enum.xml")));
                Click(f, "_closeUltraButton");
            });
            Assert.AreEqual("TestEnums", (string)XDocument.Load(FilePath("TestFmt-enum.xml")).Root.Attribute("id"));
        }

        [Test]
        public void MigrateAnOldInstallationFromTheToolsMenu()
        {
            // The old installation's root, its format folder beneath Formats, and the folder of
            // the new host program.
            string old = FilePath("old"), formats = Path.Combine(old, "Formats", "EDGE"), host = FilePath("EDGE");
            Directory.CreateDirectory(formats);
            // Old settings in version 6.2. The tab order is keyed by the old format name and lists
            // the unprefixed tab name. The assertions expect that key moved to TestFmt, the tab
            // name prefixed, the format file entry removed and the SampleForm section renamed.
            File.WriteAllText(Path.Combine(old, "settings.xml"), "<settings version=\"6.2\"><SyreRa.EDGE.Forms.Main><Node id=\"EDGEFormatFile\" value=\"Old.xsd\" /><Node id=\"Old|FormatTabOrder\" value=\"Field Samples|TabB\" /></SyreRa.EDGE.Forms.Main><SyreRa.EDGE.Format><Node id=\"Old|MRURVF\" value=\"Old.rvf\" /></SyreRa.EDGE.Format><EDGE.CustomForms.SampleForm /></settings>");
            File.WriteAllText(Path.Combine(formats, "TestFmt-enum.xml"), FormatFolder.Enums.Replace("\"red\"", "\"pink\""));
            File.WriteAllText(Path.Combine(formats, "TestFmt_Config.xml"), "<Config version=\"6.3\"><ITab><name>Field Samples</name><caption>Samples</caption><visible>false</visible></ITab></Config>");
            // Changing SB to PZ in the old report file lets the test see that the old file
            // replaced the current one, with the current file kept as .bak.
            File.WriteAllText(Path.Combine(formats, "TestFmt.rvf"), FormatFolder.Rvf.Replace("SB", "PZ"));
            // The new installation: the host program EDGE.exe with its assemblies and its settings; it runs as the program
            // (the entry assembly) in a domain of its own, and the migration runs from its Tools menu.
            Directory.CreateDirectory(host);
            // Copies every .dll and .exe from the test folder so the new domain, whose
            // ApplicationBase is the host folder, can load the program and its assemblies.
            foreach (string file in Directory.GetFiles(TestContext.CurrentContext.TestDirectory).Where(f => f.EndsWith(".dll") || f.EndsWith(".exe")))
                File.Copy(file, Path.Combine(host, Path.GetFileName(file)));
            // The host's existing settings; after the migration this exact text is expected in
            // settings.xml.old.
            File.WriteAllText(Path.Combine(host, "settings.xml"), "<settings />");
            AppDomain domain = AppDomain.CreateDomain("EDGE.exe", null, new AppDomainSetup { ApplicationBase = host });
            // The old folder's path reaches the other domain only through domain data;
            // MigrateFromToolsMenu reads it back under the key "old".
            domain.SetData("old", old);
            // Runs first in the new domain, so the message hook and the Idle handler are in place
            // before the program starts its message loop. It is a static method, so no fixture
            // instance has to cross into that domain.
            domain.DoCallBack(MigrateFromToolsMenu);
            // Blocks until the program's entry point returns, which happens after the Idle handler
            // closes the main form. The schema path is the program's argument.
            domain.ExecuteAssembly(Path.Combine(host, "EDGE.exe"), new[] { _schema });
            // Read before Unload, because the domain's data is gone once it is unloaded.
            string messages = (string)domain.GetData("messages");
            AppDomain.Unload(domain);

            StringAssert.Contains(My.Resources.msg_ConfigMergeSuccess, messages);
            XDocument settings = XDocument.Load(Path.Combine(host, "settings.xml"));
            Assert.AreEqual("6.5", (string)settings.Root.Attribute("version"));
            XElement main = settings.Root.Element("SyreRa.EDGE.Forms.Main");
            Assert.AreEqual("TestFmt|FormatTabOrder", (string)main.Element("Node").Attribute("id"));
            Assert.AreEqual("TabFieldSamples|TabB", (string)main.Element("Node").Attribute("value"));
            // After the migration only the tab order Node is left in the main form's section.
            Assert.AreEqual(1, main.Elements().Count(), "the format file entry is removed");
            Assert.IsNotNull(settings.Root.Element("SyreRa.EDGE.BaseForms.SampleForm"));
            Assert.AreEqual("<settings />", File.ReadAllText(Path.Combine(host, "settings.xml.old")));
            StringAssert.Contains("PZ", File.ReadAllText(FilePath("TestFmt.rvf")));
            Assert.AreEqual(FormatFolder.Rvf, File.ReadAllText(FilePath("TestFmt.rvf.bak")));
            StringAssert.Contains("pink", File.ReadAllText(FilePath("TestFmt-enum.xml")));
            Assert.AreEqual(FormatFolder.Enums, File.ReadAllText(FilePath("TestFmt-enum.xml.old")));
            Assert.AreEqual("TabFieldSamples", XDocument.Load(FilePath("TestFmt_Config.xml")).Root.Element("ITab").Element("name").Value);
            Assert.AreEqual(FormatFolder.Config, File.ReadAllText(FilePath("TestFmt_Config.xml.old")));
        }

        [Test]
        public void MigrationOnAFreshInstallationWithoutSettingsCopiesTheOldSettings()
        {
            // The host folder gets no settings.xml here, so the migration must write one from the
            // old settings and bring it to version 6.5.
            string old = FilePath("old"), host = FilePath("EDGE");
            Directory.CreateDirectory(old);
            File.WriteAllText(Path.Combine(old, "settings.xml"), "<settings version=\"6.2\"><SyreRa.EDGE.Forms.Main><Node id=\"TestFmt|FormatTabOrder\" value=\"Field Samples|TabB\" /></SyreRa.EDGE.Forms.Main></settings>");
            Directory.CreateDirectory(host);
            foreach (string file in Directory.GetFiles(TestContext.CurrentContext.TestDirectory).Where(f => f.EndsWith(".dll") || f.EndsWith(".exe")))
                File.Copy(file, Path.Combine(host, Path.GetFileName(file)));
            AppDomain domain = AppDomain.CreateDomain("EDGE.exe", null, new AppDomainSetup { ApplicationBase = host });
            domain.SetData("old", old);
            domain.DoCallBack(MigrateFromToolsMenu);
            domain.ExecuteAssembly(Path.Combine(host, "EDGE.exe"), new[] { _schema });
            AppDomain.Unload(domain);

            XDocument settings = XDocument.Load(Path.Combine(host, "settings.xml"));
            Assert.AreEqual("6.5", (string)settings.Root.Attribute("version"));
            Assert.AreEqual("TabFieldSamples|TabB", (string)settings.Root.Element("SyreRa.EDGE.Forms.Main").Element("Node").Attribute("value"));
        }

        // In the host's domain: picks Tools > Migrate Settings and Format..., chooses the old installation in the folder
        // dialog, answers Yes to the questions, keeps the messages and closes the host.
        private static void MigrateFromToolsMenu()
        {
            // Kept in a local list because this code runs in the host's domain, where the
            // fixture's fields are not reachable; the list goes back as one joined string.
            List<string> messages = new List<string>();
            // YesNo questions get Yes and every other box gets OK, so the migration runs through
            // its questions unattended.
            MessageBoxHelper.Answer = (text, buttons) =>
            {
                messages.Add(text);
                return buttons == MessageBoxButtons.YesNo ? DialogResult.Yes : DialogResult.OK;
            };
            bool started = false;
            // Idle is raised many times, including inside the modal loops that the menu click
            // opens. Each time the handler either answers an open folder dialog or, once, starts
            // the migration.
            Application.Idle += (s, e) =>
            {
                Form dialog = FolderDialog();
                if (dialog != null)
                {
                    ((FolderBrowserDialog)dialog.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog)).SelectedPath = (string)AppDomain.CurrentDomain.GetData("old");
                    dialog.DialogResult = DialogResult.OK;
                }
                else if (!started && Main.GetInstance().GetFormat() != null)
                {
                    started = true;
                    try { ToolsMenuItem("&Migrate Settings and Format...").PerformClick(); }
                    catch (Exception ex) { messages.Add(ex.ToString()); }
                    // Stored before Close, because closing the main form ends ExecuteAssembly in
                    // the test domain.
                    AppDomain.CurrentDomain.SetData("messages", string.Join("\n", messages));
                    Main.GetInstance().Close();
                }
            };
        }

        [Test]
        public void MigrationIsRefusedWhileTheEddHasUnsavedChanges()
        {
            // Adding a row to an EDD table leaves unsaved changes; "S-1" fills the row's first
            // column.
            Main.GetInstance().GetFormat().Edd.Tables["FieldSample"].Rows.Add("S-1");
            bool asked = false;
            // Should the folder dialog appear, it is cancelled so the test cannot hang, and the
            // flag records that it was shown.
            EventHandler idle = (s, e) =>
            {
                Form dialog = FolderDialog();
                if (dialog != null)
                {
                    asked = true;
                    dialog.DialogResult = DialogResult.Cancel;
                }
            };
            Application.Idle += idle;
            ToolsMenuItem("&Migrate Settings and Format...").PerformClick();
            // Removed so the handler does not run during later tests.
            Application.Idle -= idle;
            CollectionAssert.AreEqual(new[] { My.Resources.msg_MustSaveEddBeforeConfig }, _messages);
            Assert.IsFalse(asked, "no folder is asked for");
        }

        [Test]
        public void EdpExportLiveDataAndUpperCaseToggles()
        {
            Run(f =>
            {
                Select(f, "EdpExport");
                Field<CheckBox>(f, "disableLocationsCheckBox").Checked = true;
                // The file is read while the dialog is still open, which shows the box saves as
                // soon as it is checked.
                Assert.IsTrue(new FormatConfig(FilePath("TestFmt_Config.xml")).EdpExport_DisableLocationLoading, "saved at once");
                Assert.IsTrue(Field<CheckBox>(f, "liveDataCheckBox").Checked);
                Assert.IsTrue(Field<CheckBox>(f, "upperCaseKeyValuesCheckBox").Checked);
                Field<CheckBox>(f, "liveDataCheckBox").Checked = false;
                Field<CheckBox>(f, "upperCaseKeyValuesCheckBox").Checked = false;
                Click(f, "_closeUltraButton");
            });
            string plugin = File.ReadAllText(FilePath(Path.Combine("Plugins", "Format.xsd")));
            // After live data is turned off, the plug-in schema must hold the Live Begin marker
            // followed on the next line by the do-not-delete comment, with a FormatBackup.xsd
            // kept.
            StringAssert.Contains("<!--Live Begin-->" + Environment.NewLine + "<!--DO NOT DELETE THIS LINE", plugin);
            Assert.IsTrue(File.Exists(FilePath(Path.Combine("Plugins", "FormatBackup.xsd"))));
            StringAssert.Contains("msprop:UppercaseKeyValues=\"false\"", File.ReadAllText(_schema));
            Assert.IsTrue(File.Exists(_schema + "-backup"));
            // Searching from the ConvertKeyFieldsToUpper line onward, the N entry must now come
            // before the Y entry once upper case is turned off.
            string[] enums = File.ReadAllLines(FilePath("TestFmt-enum.xml"));
            int type = Array.FindIndex(enums, l => l.Contains("ConvertKeyFieldsToUpper"));
            Assert.Less(Array.FindIndex(enums, type, l => l.Contains("value=\"N\"")), Array.FindIndex(enums, type, l => l.Contains("value=\"Y\"")));
            Assert.IsTrue(File.Exists(FilePath("TestFmt-enum.xmlbak")));
        }

        [Test]
        public void UpperCaseOffWithOnlyAnNEntryLeavesTheEnumFileWhole()
        {
            // LastIndexOf finds the last Y entry, and removing 28 characters, exactly the length
            // of that tag, leaves the type with only an N entry.
            int y = FormatFolder.Enums.LastIndexOf("<xs:enumeration value=\"Y\" />");
            File.WriteAllText(FilePath("TestFmt-enum.xml"), FormatFolder.Enums.Remove(y, 28));
            Run(f =>
            {
                Field<CheckBox>(f, "upperCaseKeyValuesCheckBox").Checked = false;
                Click(f, "_closeUltraButton");
            });
            // The file must still begin with its XML declaration, that is, the rewrite did not cut
            // it short.
            StringAssert.StartsWith("<?xml", File.ReadAllText(FilePath("TestFmt-enum.xml")));
        }

        [TestCase(DialogResult.Yes, true)]
        [TestCase(DialogResult.No, false)]
        public void CloseWithUnsavedChangesAsks(DialogResult answer, bool saved)
        {
            bool ok = Run(f =>
            {
                Select(f, "Enum_colour");
                _texts.Enqueue("white");
                Click(f, "_addEnumUltraButton");
                // The first close is answered Cancel and must leave the tool open; the second gets
                // the case's answer. Yes saves "white" and No drops it, and the save question is
                // asked twice in all.
                _answers.Enqueue(DialogResult.Cancel);
                Click(f, "_closeUltraButton");
                Assert.IsTrue(f.Visible, "Cancel keeps the tool open");
                _answers.Enqueue(answer);
                Click(f, "_closeUltraButton");
            });
            Assert.AreEqual(2, _messages.Count(m => m == My.Resources.msg_SaveChanges));
            Assert.AreEqual(saved, File.ReadAllText(FilePath("TestFmt-enum.xml")).Contains("white"));
        }

        [Test]
        public void ExecuteWithoutAnOpenFormatSaysSoAndReturnsFalse()
        {
            // With no format open, Execute must refuse and show one message.
            Main.GetInstance().SetFormat(null);
            Assert.IsFalse(new ConfigurationForm().Execute());
            CollectionAssert.AreEqual(new[] { My.Resources.msg_FormatMustOpenForConfig }, _messages);
        }

        [TestCase("zip")]
        [TestCase("force save")]
        [TestCase("unsaved EDD")]
        public void ExecuteIsRefusedForAZippedFormatOrAnUnsavedEdd(string state)
        {
            // Each state alone is enough for Execute to refuse, and each refusal shows exactly one
            // message.
            Format format = Main.GetInstance().GetFormat();
            if (state == "zip")
                format.FormatZip = true;
            else if (state == "force save")
                format.ForceSave = true;
            else
                format.Edd.Tables["FieldSample"].Rows.Add("S-1");
            Assert.IsFalse(new ConfigurationForm().Execute());
            Assert.AreEqual(1, _messages.Count);
        }

        /// <summary>
        /// The cases give a name beginning with "xml", a name with a space, a name beginning with a
        /// digit, a length that is not a number, a length of 300, and a name already in use.
        /// </summary>
        [TestCase("xmlType", "12")]
        [TestCase("two words", "12")]
        [TestCase("9lives", "12")]
        [TestCase("size", "abc")]
        [TestCase("size", "300")]
        [TestCase("colour", "5")]
        public void NewEnumerationTypeRulesRefuseBadNamesAndLengths(string name, string length)
        {
            Run(f =>
            {
                _texts.Enqueue(name);
                _texts.Enqueue(length);
                Click(f, "newButton");
                // For "colour" only the node already there remains; none of the other names may
                // appear under the Enum node.
                Assert.AreEqual(name == "colour" ? 1 : 0, Field<UltraTree>(f, "_categoryUltraTree").Nodes["Enum"].Nodes.Count(n => n.Text == name));
                Assert.IsNotEmpty(_messages);
                // A refused type must not set the private _enumChanged flag, so closing asks
                // nothing about unsaved changes.
                Assert.IsFalse((bool)typeof(ConfigurationForm).GetField("_enumChanged", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
                Click(f, "_closeUltraButton");
            });
        }

        [Test]
        public void AddingAnExistingEnumerationValueIsRefused()
        {
            Run(f =>
            {
                Select(f, "Enum_colour");
                _texts.Enqueue("red");
                Click(f, "_addEnumUltraButton");
                // The colour type keeps its three values; the refused value is not added.
                Assert.AreEqual(3, Field<UltraListView>(f, "_enumUltraListView").Items.Count);
                CollectionAssert.AreEqual(new[] { My.Resources.msg_EnumValueExist }, _messages);
                Click(f, "_closeUltraButton");
            });
        }

        [TestCase("TestFmt-enum.xml", "msg_EnumMergeFailed")]
        [TestCase("TestFmt-values.xml", "msg_InvalidFilename")]
        public void MergingTheCurrentOrAWronglyNamedEnumFileIsRefused(string file, string message)
        {
            // A copy under another name. Merging the current file itself gives msg_EnumMergeFailed
            // and merging the copy gives msg_InvalidFilename; neither case backs up the enum file.
            File.Copy(FilePath("TestFmt-enum.xml"), FilePath("TestFmt-values.xml"), true);
            Run(f =>
            {
                Assert.IsFalse((bool)Call(f, "initializeEnumMerge", FilePath(file)));
                Click(f, "_closeUltraButton");
            });
            // The expected text is looked up by resource name, so each case states only which
            // message it wants.
            CollectionAssert.AreEqual(new[] { My.Resources.ResourceManager.GetString(message) }, _messages);
            Assert.IsFalse(File.Exists(FilePath("TestFmt-enum.xml.old")));
        }

        // Runs the tool as the host does; the actions run once the dialog is shown.
        private static bool Run(Action<ConfigurationForm> actions)
        {
            ConfigurationForm form = new ConfigurationForm();
            Exception error = null;
            // Shown is raised after the dialog is visible, so the actions run inside its modal
            // loop. On an exception the dialog is cancelled so that Execute returns.
            form.Shown += (s, e) =>
            {
                try { actions(form); }
                catch (Exception ex) { error = ex; form.DialogResult = DialogResult.Cancel; }
            };
            // Execute returns only after the dialog closes, whether the actions closed it or an
            // exception cancelled it.
            bool result = form.Execute();
            form.Dispose();
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
            return result;
        }

        // Runs the tool from the host's Tools menu entry; the actions run once the tool is shown.
        private static void RunFromToolsMenu(Action<ConfigurationForm> actions)
        {
            Exception error = null;
            EventHandler idle = null;
            // The menu entry creates the dialog itself, so Idle polls the open forms until a
            // visible ConfigurationForm appears.
            idle = (s, e) =>
            {
                ConfigurationForm form = Application.OpenForms.OfType<ConfigurationForm>().FirstOrDefault(f => f.Visible);
                if (form == null)
                    return;
                // Removed before the actions run, because actions that pump messages, such as
                // Edit, raise Idle again and would start the actions a second time.
                Application.Idle -= idle;
                try { actions(form); }
                catch (Exception ex) { error = ex; form.DialogResult = DialogResult.Cancel; }
            };
            Application.Idle += idle;
            ToolsMenuItem("&Configuration...").PerformClick();
            // Removed again in case the dialog never appeared and the handler never removed
            // itself.
            Application.Idle -= idle;
            if (error != null)
                ExceptionDispatchInfo.Capture(error).Throw();
        }

        private static ToolStripItem ToolsMenuItem(string text)
        {
            // Reads the main form's private Tools menu field; Single throws unless exactly one
            // entry has the given text, ampersand included.
            ToolStripMenuItem tools = (ToolStripMenuItem)typeof(Main).GetField("_menuTools", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Main.GetInstance());
            return tools.DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == text);
        }

        // The open folder dialog: under Mono a common dialog shows as a form of CommonDialog's own.
        private static Form FolderDialog() => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().DeclaringType == typeof(CommonDialog));

        private static T Field<T>(ConfigurationForm form, string name)
        {
            // GetField returns null for an unknown name, and the call then throws a
            // NullReferenceException.
            return (T)typeof(ConfigurationForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static object Call(ConfigurationForm form, string name, params object[] args)
        {
            // Exceptions thrown by the invoked method arrive wrapped in a
            // TargetInvocationException.
            return typeof(ConfigurationForm).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
        }

        private static DataTable Table(ConfigurationForm form, string grid) => (DataTable)Field<UltraGrid>(form, grid).DataSource;

        /// <summary>
        /// Finds the first row whose name cell shows the given text; First throws if there is none.
        /// </summary>
        private static UltraGridRow Row(UltraGrid grid, string name) => grid.Rows.First(r => r.Cells["name"].Text == name);

        // Clicks a cell of the grid and types a value in it, as the user does.
        private static void Edit(UltraGrid grid, string row, string column, object value)
        {
            // Pending messages are handled first so that the grid's DataGridView has its rows and
            // columns. Rows carry their UltraGridRow in Tag and columns their UltraGridColumn,
            // which is how the row name and column key are matched.
            Application.DoEvents();
            DataGridView view = grid.Controls.OfType<DataGridView>().Single();
            int r = view.Rows.Cast<DataGridViewRow>().First(x => ((UltraGridRow)x.Tag).Cells["name"].Text == row).Index;
            int c = view.Columns.Cast<DataGridViewColumn>().First(x => ((UltraGridColumn)x.Tag).Key == column).Index;
            // OnCellClick is protected and is invoked by reflection so the cell click runs the way
            // a mouse click does, before the value is typed.
            typeof(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { new DataGridViewCellEventArgs(c, r) });
            view[c, r].Value = value;
        }

        private static void Click(ConfigurationForm form, string button)
        {
            // Tool strip items and buttons are both clicked through PerformClick; a control of any
            // other type fails the cast to Button.
            object control = typeof(ConfigurationForm).GetField(button, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            if (control is ToolStripItem item)
                item.PerformClick();
            else
                ((Button)control).PerformClick();
        }

        private static void Select(ConfigurationForm form, string key)
        {
            UltraTree tree = Field<UltraTree>(form, "_categoryUltraTree");
            // Looks among the top-level nodes first and, when that lookup gives null, under the
            // Enum node, where the enumeration types are.
            tree.SelectedNode = tree.Nodes[key] ?? tree.Nodes["Enum"].Nodes[key];
        }

        private static void SelectFormatTable(ConfigurationForm form, string table)
        {
            UltraTree tree = Field<UltraTree>(form, "_categoryUltraTree");
            // The nodes of format tables sit under FormatSections, keyed "Format_" plus the table
            // name.
            tree.SelectedNode = tree.Nodes["FormatSections"].Nodes["Format_" + table];
        }

        private static void SelectItem(UltraListView list, string value)
        {
            // Cleared first, so that exactly one item is selected when a button is clicked.
            list.SelectedItems.Clear();
            list.SelectedItems.Add(list.Items.First(i => i.Value.Equals(value)));
        }

        // A host tab and the format plug-in's information as the tool sees them: the few answers it asks for.
        private static ITabForm Tab(string name) => (ITabForm)new Stand(typeof(ITabForm), new Dictionary<string, object> { { "get_Name", name }, { "get_Form", new Form() } }).GetTransparentProxy();

        /// <summary>
        /// Both members the tool asks for are answered with "Location"; every other call gets no
        /// stored answer.
        /// </summary>
        internal static IFormatInfo FormatInfo() => (IFormatInfo)new Stand(typeof(IFormatInfo), new Dictionary<string, object> { { "GetLocationTableKey", "Location" }, { "GetTableFile", "Location" } }).GetTransparentProxy();

        /// <summary>
        /// A remoting proxy that answers each call on an interface by looking up the method's name
        /// in a dictionary.
        /// </summary>
        private class Stand : RealProxy, IRemotingTypeInfo
        {
            /// <summary>
            /// Keyed by method name, so properties appear under their getter names, such as
            /// "get_Name".
            /// </summary>
            private readonly Dictionary<string, object> _answers;

            public Stand(Type type, Dictionary<string, object> answers) : base(type) { _answers = answers; }

            /// <summary>
            /// Part of IRemotingTypeInfo; the proxy neither reads nor sets it.
            /// </summary>
            public string TypeName { get; set; }

            /// <summary>
            /// Allowing a cast to any interface lets the proxy be cast to the interface the caller
            /// expects.
            /// </summary>
            public bool CanCastTo(Type fromType, object o) => fromType.IsInterface;

            public override IMessage Invoke(IMessage msg)
            {
                IMethodCallMessage call = (IMethodCallMessage)msg;
                object answer;
                // TryGetValue leaves the answer null when the method name has no entry.
                _answers.TryGetValue(call.MethodName, out answer);
                // Returns the answer with no out arguments, in the caller's call context.
                return new ReturnMessage(answer, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
