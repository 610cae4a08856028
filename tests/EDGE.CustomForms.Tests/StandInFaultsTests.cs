/*
 * Drives the activity form through its Setup menu and checks that picking an activity in the
 * section selector adds one matching ActivityControl to the form's flow panel. Helpers search the
 * whole control tree for tool strips and find menu items by their text.
 */
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Controls;
using EDGE.CustomForms.Forms;
using NUnit.Framework;

namespace EDGE.CustomForms.Tests
{
    /// <summary>The jobs of the custom forms that rest on the Infragistics stand-ins.</summary>
    [TestFixture]
    public class StandInFaultsTests : HostFixture
    {
        /// <summary>
        /// First throws if no item has this text, so a renamed menu entry fails the test here
        /// rather than later.
        /// </summary>
        private static ToolStripItem MenuItem(ToolStripItemCollection items, string text) => items.Cast<ToolStripItem>().First(i => i.Text == text);

        [Test]
        public void ActivityForm_SetupActivitySectionsNewSectionAddsTheSectionToTheForm()
        {
            ActivityForm form = Show<ActivityForm>();
            SelectLocations("MW-1");
            // Strips searches the whole control tree, so this finds a Setup menu that sits inside
            // nested panels and not only one held directly by the form.
            ToolStripDropDownItem setup = form.Controls.Cast<Control>().SelectMany(Strips).SelectMany(s => s.Items.OfType<ToolStripDropDownItem>()).First(i => i.Text == "Setup");
            ToolStripDropDownItem sections = (ToolStripDropDownItem)MenuItem(setup.DropDownItems, "Activity Sections");
            setup.ShowDropDown();
            sections.ShowDropDown();
            // The callback sets the activity and accepts the dialog; it is given here, before the
            // New Section click below.
            Answer<ActivitySectionSelector>(dialog =>
            {
                dialog.Activity = "CASING_COND";
                ((Button)dialog.AcceptButton).PerformClick();
            });
            MenuItem(sections.DropDownItems, "New Section").PerformClick();
            // Lets pending window messages run before the panel is read.
            Application.DoEvents();
            CollectionAssert.AreEqual(new[] { "CASING_COND" }, Field<Control>(form, "flowLayoutPanel2").Controls.OfType<ActivityControl>().Select(a => a.Activity));
        }

        /// <summary>
        /// Pre-order walk: a control that is itself a ToolStrip comes before any strips nested
        /// inside it.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<ToolStrip> Strips(Control control) =>
            (control is ToolStrip ? new[] { (ToolStrip)control } : new ToolStrip[0]).Concat(control.Controls.Cast<Control>().SelectMany(Strips));
    }
}
