/*
 * Lists the given options with the first preselected; OK, Enter or a double-click copies the
 * selected text to OptionValue and closes with DialogResult.OK, while Cancel or Escape leaves
 * OptionValue null.
 */
using System;
using System.Windows.Forms;

namespace EDGE.Plugins.Devices.ComCommunication
{
    /// <summary>
    /// Lets the user pick one value out of a scan that holds several.
    /// </summary>
    public class OptionDialog : Form
    {
        private ListBox lstOptions;
        private Button btnOK;
        private Button btnCancel;

        public OptionDialog(string[] options)
        {
            InitializeComponent();
            lstOptions.Items.AddRange(options);
            if (options.Length > 0)
                lstOptions.SelectedIndex = 0;
        }

        /// <summary>
        /// Gets the value the user picked.
        /// </summary>
        public string OptionValue { get; private set; }

        private void InitializeComponent()
        {
            lstOptions = new ListBox();
            btnOK = new Button();
            btnCancel = new Button();
            SuspendLayout();

            lstOptions.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lstOptions.Location = new System.Drawing.Point(12, 12);
            lstOptions.Size = new System.Drawing.Size(260, 186);
            lstOptions.DoubleClick += new EventHandler(btnOK_Click);

            btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOK.Location = new System.Drawing.Point(116, 208);
            btnOK.Size = new System.Drawing.Size(75, 23);
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);

            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.Location = new System.Drawing.Point(197, 208);
            btnCancel.Size = new System.Drawing.Size(75, 23);
            btnCancel.Text = "Cancel";

            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new System.Drawing.Size(284, 243);
            Controls.Add(lstOptions);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            TopMost = true;
            Text = "Select a value";
            ResumeLayout(false);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // With an empty list nothing is selected, so the dialog stays open instead of
            // returning OK without a value.
            if (lstOptions.SelectedItem == null)
                return;
            OptionValue = lstOptions.SelectedItem.ToString();
            DialogResult = DialogResult.OK;
        }
    }
}
