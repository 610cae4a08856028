/*
 * Tests the analyte menu that AnalyteMagToolManager builds in an Infragistics toolbar, and the
 * result-column visibility that DataTableProxyMulti keeps for FieldResults_v1. Each test replaces
 * the rt_mth_anl_group rows and hands the format to the proxy through Handler_AfterFormatOpened.
 * It then adds the popup menu the manager fills and sets the menu up. Menu tools are pressed by
 * key; a key joins the menu key, the group and the analyte or flag with └.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using EDGE.CustomForms.Controls;
using Infragistics.Win.UltraWinToolbars;
using NUnit.Framework;
using SyreRa.EDGE;
using SyreRa.EDGE.Data;

namespace EDGE.CustomForms.Tests
{
    [TestFixture, Apartment(System.Threading.ApartmentState.STA)]
    public class FieldResultsTests : FormatFixture
    {
        [Test]
        public void AnalyteMenuHidesGroupsAndTheLockRestoresTheAnalytesSaved()
        {
            DataTable groups = Format.Rvf.Tables["rt_mth_anl_group"];
            // Clearing first leaves exactly the groups added here. Only FIELD_PARAMS gets a result
            // row, so it alone is expected from ShowResultGroups.
            groups.Clear();
            groups.Rows.Add("FIELD_PARAMS", "field");
            groups.Rows.Add("Alkalinity", "field");
            AddRow("FieldResults_v1", "sys_sample_code", "S-1", "method_analyte_group_code", "FIELD_PARAMS", "cas_rn", "PH", "result_value", "7.1");
            DataTableProxyMulti proxy = new DataTableProxyMulti { TableNameMaster = "FieldSample_v1", TableNameDetail = "FieldResults_v1", EddField_FieldParameter = "cas_rn" };
            proxy.Handler_AfterFormatOpened(this, new EventArgsFormat { Format = Format });
            UltraToolbarsManager toolbars = new UltraToolbarsManager();
            PopupMenuTool menu = new PopupMenuTool("Menu.MAG");
            toolbars.Tools.Add(menu);
            AnalyteMagToolManager analytes = new AnalyteMagToolManager("cas_rn", "Menu.MAG", null, proxy);
            analytes.SetupAnalyteMagMenu("rt_mth_anl_group", "rt_mth_anl_group_member", Format, toolbars, null, null);
            List<object> samples = new List<object> { "S-1" };
            List<string> shown = null;

            // Filtering on S-1, which has the PH result, lists FIELD_PARAMS and shows the PH
            // column.
            proxy.FilterDetailTable_Result(ref samples);
            proxy.ShowResultGroups(ref shown);
            List<string> groupsWithResults = shown;
            bool shownWithResults = proxy.IsVisibleResultColumn("FIELD_PARAMS", "cas_rn", "PH");
            // Clicking the group's └False tool is expected to hide PH.
            toolbars.Click(toolbars.Tools["Menu.MAG└FIELD_PARAMS└False"]);
            bool shownAfterHiding = proxy.IsVisibleResultColumn("FIELD_PARAMS", "cas_rn", "PH");
            StateButtonTool ph = (StateButtonTool)toolbars.Tools["Menu.MAG└FIELD_PARAMS└PH"];
            // PH is clicked before SaveAnalyte stores the menu state under LOCKED_LIST. The
            // restore below is expected to show PH and leave COLOR hidden.
            toolbars.Click(ph);
            AnalyteMagToolManager.SaveAnalyte(null, menu, "LOCKED_LIST");
            // S-2 has no results, so after this filter PH is hidden. Only RestoreAnalyte is
            // expected to bring it back.
            samples = new List<object> { "S-2" };
            proxy.FilterDetailTable_Result(ref samples);
            shown = null;
            proxy.ShowResultGroups(ref shown);
            bool shownAfterClearing = proxy.IsVisibleResultColumn("FIELD_PARAMS", "cas_rn", "PH");
            AnalyteMagToolManager.RestoreAnalyte(null, proxy, analytes, toolbars, "LOCKED_LIST");

            CollectionAssert.AreEqual(new[] { "FIELD_PARAMS" }, groupsWithResults);
            Assert.IsTrue(shownWithResults);
            Assert.IsFalse(shownAfterHiding);
            Assert.IsFalse(shownAfterClearing);
            Assert.IsTrue(proxy.IsVisibleResultColumn("FIELD_PARAMS", "cas_rn", "PH"));
            Assert.IsFalse(proxy.IsVisibleResultColumn("FIELD_PARAMS", "cas_rn", "COLOR"));
        }

        [Test]
        public void AnalyteMenuSetUpAgainOnAFormatReopenKeepsItsGroupsAndOneShortcut()
        {
            DataTable groups = Format.Rvf.Tables["rt_mth_anl_group"];
            groups.Clear();
            groups.Rows.Add("FIELD_PARAMS", "field");
            DataTableProxyMulti proxy = new DataTableProxyMulti { TableNameMaster = "FieldSample_v1", TableNameDetail = "FieldResults_v1", EddField_FieldParameter = "cas_rn" };
            proxy.Handler_AfterFormatOpened(this, new EventArgsFormat { Format = Format });
            UltraToolbarsManager toolbars = new UltraToolbarsManager();
            PopupMenuTool menu = new PopupMenuTool("Menu.MAG");
            toolbars.Tools.Add(menu);
            UltraToolbar toolbar = new UltraToolbar("Results");
            toolbars.Toolbars.AddRange(new[] { toolbar });

            // The menu is set up twice with fresh managers on the same toolbars manager, as on a
            // format reopen. The group entry must remain, and the toolbar must hold one
            // shortcut_FIELD_PARAMS tool, not two.
            for (int open = 0; open < 2; open++)
            {
                // The lambda returns the groups that are expected to get a toolbar shortcut, here
                // FIELD_PARAMS only.
                new AnalyteMagToolManager("cas_rn", "Menu.MAG", null, proxy).SetupAnalyteMagMenu("rt_mth_anl_group", "rt_mth_anl_group_member", Format, toolbars, toolbar, () => new List<string> { "FIELD_PARAMS" });
            }

            Assert.That(menu.Tools.Select(t => t.Key), Does.Contain("Menu.MAG└FIELD_PARAMS"));
            Assert.AreEqual(1, toolbar.Tools.Count(t => t.Key == "shortcut_FIELD_PARAMS"));
        }
    }
}
