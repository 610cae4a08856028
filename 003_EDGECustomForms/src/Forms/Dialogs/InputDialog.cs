/*
 * Shows a modal prompt with an editable combo box and OK and Cancel buttons. The three public Show
 * overloads all pass to the private one, with null for the font or suggestions they lack. On OK
 * the typed text comes back through value; otherwise the initial text comes back, which is the
 * empty string for the first overload.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace EDGE.CustomForms.Forms.Dialogs
{
    /// <summary>
    /// Asks for one line of text.
    /// </summary>
    public class InputDialog : Form
    {
        /// <summary>
        /// DropDown style accepts free text as well as picking a suggestion.
        /// </summary>
        private readonly ComboBox _input = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDown };

        private InputDialog(string prompt, string title, string initial, Font font, List<string> suggestions)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            if (font != null)
            {
                Font = font;
            }
            // Height follows the font set just above, e.g. a Font.Height of 13 gives 4 * 13 + 40 =
            // 92.
            ClientSize = new Size(360, 4 * Font.Height + 40);
            if (suggestions != null)
            {
                _input.Items.AddRange(suggestions.ToArray());
            }
            // A null initial value is shown as empty text.
            _input.Text = initial ?? string.Empty;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, AutoSize = true };
            // With right-to-left flow the first control added sits at the right edge, so Cancel is
            // rightmost and OK is to its left.
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            Controls.Add(_input);
            // Docking is applied from the last control added, so the prompt label takes the top
            // edge and the input docks just below it.
            Controls.Add(new Label { Text = prompt, Dock = DockStyle.Top, AutoSize = true });
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public static DialogResult Show(IWin32Window owner, string prompt, string title, out string value)
        {
            return Show(owner, prompt, title, string.Empty, null, null, out value);
        }

        public static DialogResult Show(IWin32Window owner, string prompt, string title, string initial, Font font, out string value)
        {
            return Show(owner, prompt, title, initial, font, null, out value);
        }

        public static DialogResult Show(IWin32Window owner, string prompt, string title, string initial, List<string> suggestions, out string value)
        {
            return Show(owner, prompt, title, initial, null, suggestions, out value);
        }

        private static DialogResult Show(IWin32Window owner, string prompt, string title, string initial, Font font, List<string> suggestions, out string value)
        {
            using (InputDialog dialog = new InputDialog(prompt, title, initial, font, suggestions))
            {
                DialogResult result = dialog.ShowDialog(owner);
                // Anything but OK returns initial unchanged, which is null if the caller passed
                // null.
                value = result == DialogResult.OK ? dialog._input.Text : initial;
                return result;
            }
        }
    }
}
