/*
 * Shows text with one button per dictionary entry, labelled with the key. Clicking a button stores
 * that entry's value and closes the dialog with OK. Show returns the stored value, or -1 if the
 * window closes another way.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace EDGE.CustomForms.Forms.Dialogs
{
    /// <summary>
    /// A message with one button per choice; the answer is the value of the button pressed.
    /// </summary>
    public class MessageDialog : Form
    {
        /// <summary>
        /// Stays -1 unless a button is clicked, so a choice whose value is -1 looks the same as
        /// closing.
        /// </summary>
        private int _answer = -1;

        private MessageDialog(string text, string caption, Dictionary<string, int> buttons)
        {
            Text = caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            // Width grows with the button count, e.g. 5 buttons give 450, and fewer than 5 keep
            // 360.
            ClientSize = new Size(Math.Max(360, buttons.Count * 90), 4 * Font.Height + 40);
            FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            List<Button> ordered = new List<Button>();
            foreach (KeyValuePair<string, int> choice in buttons)
            {
                // Copied to a local so each click handler keeps its own value.
                int value = choice.Value;
                Button button = new Button { Text = choice.Key, Name = choice.Key };
                button.Click += (s, e) =>
                {
                    _answer = value;
                    DialogResult = DialogResult.OK;
                };
                // Inserting at the front reverses the list, and the right-to-left flow reverses it
                // again, so buttons read left to right in dictionary order.
                ordered.Insert(0, button);
            }
            panel.Controls.AddRange(ordered.ToArray());
            Controls.Add(new Label { Text = text, Dock = DockStyle.Fill, Padding = new Padding(8) });
            Controls.Add(panel);
        }

        /// <summary>
        /// Closing the dialog without a button gives -1.
        /// </summary>
        public static int Show(IWin32Window owner, string text, string caption, Dictionary<string, int> buttons)
        {
            using (MessageDialog dialog = new MessageDialog(text, caption, buttons))
            {
                dialog.ShowDialog(owner);
                return dialog._answer;
            }
        }
    }
}
