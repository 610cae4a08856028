/*
 * Runs host-window tests on the shipped format with one lithology row for MW-1. Most tests drive
 * the shared window that HostFixture opens. SampleForm_NewAfterASafetyRecord runs its scenario in
 * a separate application domain named "EDGE" instead. There, InEdge passes the EDD rows and the
 * scenario name in through the domain's data slots. RunScenario writes and opens the EDD, calls
 * the named static method with the Main window, and passes back either its string or the exception
 * text through the "result" slot.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE.Forms;

namespace EDGE.CustomForms.Tests
{
    /// <summary>Jobs that need the tables, columns, keys and enumerations of the format 002 ships.</summary>
    [TestFixture]
    public class FormatFilesTests : HostFixture
    {
        /// <summary>
        /// The lithology row gives MW-1 a SAND interval from depth 0 to 4, which the boring log
        /// test looks for among the grid's section labels.
        /// </summary>
        protected override string EddRows => @"
  <lithology_field_geo><sys_loc_code>MW-1</sys_loc_code><Depth>0</Depth><End_Depth>4</End_Depth><material>SAND</material></lithology_field_geo>
";

        /// <summary>
        /// Created on the first InEdge call and reused afterwards. Later scenarios in it find the
        /// format already open and skip OpenFormat.
        /// </summary>
        private static AppDomain _edge;

        /// <summary>Runs the scenario (a static method of this class) in a domain named "EDGE", where the handler's
        /// EDGE mode is on as in the host program, and returns what it leaves in "result".</summary>
        private static string InEdge(string scenario, string edd)
        {
            if (_edge == null)
                _edge = AppDomain.CreateDomain("EDGE", null, AppDomain.CurrentDomain.SetupInformation);
            // Data slots are the only channel between the two domains here. RunScenario reads them
            // back through AppDomain.CurrentDomain.
            _edge.SetData("edd", edd);
            _edge.SetData("scenario", scenario);
            // Cleared so that a result left by an earlier scenario in the same domain cannot be
            // returned for this one.
            _edge.SetData("result", null);
            // DoCallBack runs the static RunScenario inside the EDGE domain and returns when it
            // finishes.
            _edge.DoCallBack(RunScenario);
            // Either the scenario's return value or, when it threw, the full exception text, so a
            // failure shows up in the assertion message.
            return (string)_edge.GetData("result");
        }

        private static void RunScenario()
        {
            try
            {
                // A random file name per run keeps scenarios from sharing an EDD file.
                string edd = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
                File.WriteAllText(edd, EDD_START + AppDomain.CurrentDomain.GetData("edd") + "</EDGE>");
                // Every message the host raises during the scenario is answered Yes, so no prompt
                // blocks the callback.
                SyreRa.Common.Message.Answer = (text, buttons) => DialogResult.Yes;
                Main main = Main.GetInstance();
                // The format is opened only when the window has none yet, so it is opened once per
                // domain.
                if (main.GetFormat() == null)
                {
                    main.Show();
                    main.OpenFormat(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Formats", "EDGE", "EDGE.xsd"));
                }
                main.OpenEdd(edd);
                Application.DoEvents();
                // The scenario is found by name with Static and NonPublic binding. It must
                // therefore be a private static method of this class that takes the Main window
                // and returns a string, which InEdge casts.
                AppDomain.CurrentDomain.SetData("result", typeof(FormatFilesTests).GetMethod((string)AppDomain.CurrentDomain.GetData("scenario"), BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, new object[] { main }));
                main.CloseEdd();
                File.Delete(edd);
            }
            catch (Exception ex)
            {
                AppDomain.CurrentDomain.SetData("result", ex.ToString());
            }
        }

        private static void ClickTool(Form form, string manager, string key)
        {
            // The toolbar manager is read by its private field name on the form's runtime type, so
            // the field has to be declared on that type.
            UltraToolbarsManager tools = (UltraToolbarsManager)form.GetType().GetField(manager, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
            // Clicking through the manager fires the tool's handlers as a user click does.
            // DoEvents then lets the resulting UI work finish.
            tools.Click(tools.Tools[key]);
            Application.DoEvents();
        }

        private static string SampleAfterSafety(Main main)
        {
            main.GetTaskChooser().SelectTask("T1");
            main.ShowTab("SafetyForm");
            // A new safety record is created under task T1 before the facility unit is set.
            ClickTool(main.GetTabs().OfType<SafetyForm>().Single(), "ultraToolbarsManager1", "newButton");
            // Rows[0] requires the facility table to hold a row once the EDD is open. The unit is
            // set after the safety record and before the sample is created.
            main.GetFormat().Edd.Tables["Facility_ReadOnly"].Rows[0]["default_length_unit"] = "ft";
            main.GetLocationChooser().SelectLocations(new[] { "MW-1" });
            main.ShowTab("SampleForm");
            ClickTool(main.GetTabs().OfType<SampleForm>().Single(), "_ultraToolbarsManager", "new");
            // Joins depth_unit over every FieldSample_v1 row. The expected "ft" therefore means
            // exactly one sample row exists and it took the facility unit.
            return string.Join("|", main.GetFormat().Edd.Tables["FieldSample_v1"].Rows.Cast<DataRow>().Select(r => r["depth_unit"]));
        }

        [Test]
        public void SampleForm_NewAfterASafetyRecord_TakesTheFacilityLengthUnit()
        {
            // No extra rows are passed, so the EDD holds only the task and locations of EDD_START.
            Assert.That(InEdge(nameof(SampleAfterSafety), ""), Is.EqualTo("ft"));
        }

        [Test]
        public void BoringLog_DefaultLayoutOnALocationWithLithology_ShowsTheMaterial()
        {
            SelectLocations("MW-1");
            Main.ShowTab("Boring Log");
            BoringLog form = Main.GetTabs().OfType<BoringLog>().Single();
            // The field is read through DepthForm rather than the form's runtime type, because
            // reflection on a derived type does not return a base type's private fields.
            UltraToolbarsManager tools = (UltraToolbarsManager)typeof(DepthForm).GetField("ultraToolbarsManager1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
            // Answering(Yes) closes the confirmation that the default-layout tool raises while the
            // click runs.
            Answering(DialogResult.Yes, () => tools.Click(tools.Tools["default_layout"]));

            DepthGridControl grid = Find<DepthGridControl>(form, "_depthGridControl");
            Assert.That(grid.Controls.OfType<DepthGridControl.SectionLabel>().Any(l => l.Text.Contains("SAND")), Is.True);
        }
   
        [Test]
        public void FieldSampleForm_OffersTheCocGroupsAndMembersOfTheFormat()
        {
            SelectLocations("MW-1");
            FieldSampleForm form = Show<FieldSampleForm>();

            COCSelector selector = Field<COCSelector>(form, "cocSelector1");
            // The check box captions come from the format's chain-of-custody groups and members.
            // EquivalentTo ignores their order.
            Assert.That(selector.Controls.Find("_flowLayoutPanel", true).Single().Controls.OfType<CheckBox>().Select(c => c.Text), Is.EquivalentTo(new[] { "VOC", "Alkalinity", "pH", "Color" }));
        }
    }
}
