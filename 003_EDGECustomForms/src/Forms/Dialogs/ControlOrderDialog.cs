/*
 * Lists a panel's child controls in their current order, lets the user move the selected entry up
 * or down, and on OK reorders the panel's children to match. Show runs the dialog modally and,
 * only on OK, joins the entries' names with '|' and passes that string to SetupFormOrder.
 * SetupFormOrder can also be called on its own with a stored string to restore an order. Controls
 * are matched by Name, so two controls with the same name sort together.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace EDGE.CustomForms.Forms.Dialogs
{
    /// <summary>
    /// Lets the user put the sections of a panel in order. An order is stored as the sections' names joined by '|'.
    /// </summary>
    public class ControlOrderDialog : Form
    {
        private const char SEPARATOR = '|';

        private readonly ListBox _list = new ListBox { Dock = DockStyle.Fill };

        private ControlOrderDialog(FlowLayoutPanel panel)
        {
            Text = "Section order";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(320, 300);
            _list.DisplayMember = "Text";
            foreach (Control control in panel.Controls)
            {
                // Name goes into the stored order and Text is what the list shows; a control with
                // no text is shown by its name.
                _list.Items.Add(new Entry { Name = control.Name, Text = string.IsNullOrEmpty(control.Text) ? control.Name : control.Text });
            }
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Right, FlowDirection = FlowDirection.TopDown, AutoSize = true };
            Button up = new Button { Text = "Up" };
            Button down = new Button { Text = "Down" };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            up.Click += (s, e) => Move(-1);
            down.Click += (s, e) => Move(1);
            buttons.Controls.AddRange(new Control[] { up, down, ok, cancel });
            Controls.Add(_list);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private class Entry
        {
            public string Name { get; set; }

            public string Text { get; set; }
        }

        /// <summary>
        /// step is -1 for Up and +1 for Down; nothing happens with no selection or at an edge, e.g.
        /// with 3 items and index 2, Down gives 3 &gt;= 3 and returns.
        /// </summary>
        private void Move(int step)
        {
            int index = _list.SelectedIndex;
            if (index < 0 || index + step < 0 || index + step >= _list.Items.Count)
            {
                return;
            }
            object item = _list.Items[index];
            _list.Items.RemoveAt(index);
            _list.Items.Insert(index + step, item);
            // Reselecting the moved entry lets repeated clicks keep moving the same one.
            _list.SelectedIndex = index + step;
        }

        /// <summary>
        /// On OK the panel takes the chosen order; orderKeys is the panel's order either way.
        /// </summary>
        public static DialogResult Show(IWin32Window owner, FlowLayoutPanel panel, out string orderKeys)
        {
            using (ControlOrderDialog dialog = new ControlOrderDialog(panel))
            {
                DialogResult result = dialog.ShowDialog(owner);
                if (result == DialogResult.OK)
                {
                    // Names are taken in list order, e.g. "b|a|c".
                    SetupFormOrder(panel, string.Join(SEPARATOR.ToString(), dialog._list.Items.Cast<Entry>().Select(e => e.Name)));
                }
                // Read back from the panel, so after Cancel this is the unchanged order.
                orderKeys = OrderOf(panel);
                return result;
            }
        }

        /// <summary>
        /// Puts the panel's sections in the stored order (sections not named keep their order after the named ones)
        /// and returns the panel's order.
        /// </summary>
        public static string SetupFormOrder(FlowLayoutPanel panel, string order)
        {
            // A null or empty order gives no names, so every control gets key 0 and keeps its
            // place.
            List<string> names = string.IsNullOrEmpty(order) ? new List<string>() : order.Split(SEPARATOR).ToList();
            // The key is the control's position in the stored order, and controls not named get
            // names.Count, so they go last; OrderBy is stable, so ties keep the current order.
            // Example: order "b|a" with children a, b, c gives keys 1, 0, 2, so the result is b,
            // a, c. Stored names with no matching control are ignored.
            List<Control> controls = panel.Controls.Cast<Control>()
                .OrderBy(c => names.Contains(c.Name) ? names.IndexOf(c.Name) : names.Count)
                .ToList();
            // Layout is held so the panel reflows once after every index is set.
            panel.SuspendLayout();
            for (int i = 0; i < controls.Count; i++)
            {
                panel.Controls.SetChildIndex(controls[i], i);
            }
            panel.ResumeLayout();
            return OrderOf(panel);
        }

        private static string OrderOf(FlowLayoutPanel panel)
        {
            return string.Join(SEPARATOR.ToString(), panel.Controls.Cast<Control>().Select(c => c.Name));
        }
    }
}
