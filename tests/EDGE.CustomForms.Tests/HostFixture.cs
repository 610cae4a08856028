using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Tests
{
    /// <summary>
    /// The host's main window on the shipped format and an EDD the test writes, with the custom forms as its tabs.
    /// </summary>
    [Apartment(ApartmentState.STA)]
    public abstract class HostFixture
    {
        protected const string EDD_START = @"<?xml version=""1.0"" standalone=""yes""?>
<EDGE>
  <Task_v1><task_code>T1</task_code><task_desc>Quarterly</task_desc></Task_v1>
  <Location_v1><sys_loc_code>MW-1</sys_loc_code><loc_name>Well one</loc_name><total_depth>30</total_depth></Location_v1>
  <Location_v1><sys_loc_code>MW-2</sys_loc_code><loc_name>Well two</loc_name></Location_v1>
";

        protected Main Main;
        protected string EddFile;

        /// <summary>The EDD rows the test adds to the two tasks and locations.</summary>
        protected virtual string EddRows => "";

        /// <summary>The format is opened once for the fixture (Mono keeps the windows of closed tabs, which slows each
        /// later opening); each test opens its own EDD in it, as a user opens one EDD after another.</summary>
        [OneTimeSetUp]
        public void OpenFormat()
        {
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
            Main = Main.GetInstance();
            Main.Show();
            Main.OpenFormat(Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd"));
        }

        [SetUp]
        public void OpenEdd()
        {
            EddFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
            File.WriteAllText(EddFile, EDD_START + EddRows + "</EDGE>");
            SyreRa.Common.Message.Answer = (text, buttons) => DialogResult.Yes;
            Main.OpenEdd(EddFile);
            Application.DoEvents();
        }

        [TearDown]
        public void CloseEdd()
        {
            Main.CloseEdd();
            File.Delete(EddFile);
        }

        /// <summary>Selects the tab as the user does and lets it draw.</summary>
        protected T Show<T>() where T : Form
        {
            Assert.That(Main.ShowTab(typeof(T).Name), Is.True, typeof(T).Name + " is not a tab");
            Application.DoEvents();
            return Main.GetTabs().OfType<T>().Single();
        }

        protected void SelectLocations(params string[] codes)
        {
            Main.GetLocationChooser().SelectLocations(codes);
            Application.DoEvents();
        }

        protected DataTable Table(string name) => Main.GetFormat().Edd.Tables[name];

        protected DataRow[] Rows(string table, string filter = "") => Table(table).Select(filter);

        protected static T Field<T>(object owner, string name) => (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);

        protected static T Find<T>(Control parent, string name) where T : Control => (T)parent.Controls.Find(name, true).Single();

        /// <summary>Clicks the tool of the key on the form's tool bars.</summary>
        protected static void Click(Form form, string key, string manager = "ultraToolbarsManager1")
        {
            UltraToolbarsManager tools = Field<UltraToolbarsManager>(form, manager);
            tools.Click(tools.Tools[key]);
            Application.DoEvents();
        }

        /// <summary>The EDD as saved in its file.</summary>
        protected DataSet Saved()
        {
            DataSet saved = Main.GetFormat().Edd.Clone();
            saved.ReadXml(EddFile, XmlReadMode.IgnoreSchema);
            return saved;
        }

        /// <summary>Answers every modal window (message boxes, dialogs) with the result while the action runs.</summary>
        protected void Answering(DialogResult result, System.Action action)
        {
            using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f != Main).ToList())
                        form.DialogResult = result;
                };
                timer.Start();
                action();
            }
            Application.DoEvents();
        }

        /// <summary>Answers the next modal dialog of the type with the result after the action sets it up.</summary>
        protected static void Answer<T>(Action<T> answer) where T : Form
        {
            EventHandler idle = null;
            idle = (s, e) =>
            {
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (dialog != null)
                {
                    Application.Idle -= idle;
                    answer(dialog);
                }
            };
            Application.Idle += idle;
        }
    }
}
