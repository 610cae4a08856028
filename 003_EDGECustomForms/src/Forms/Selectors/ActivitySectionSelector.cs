/*
 * Lets the user pick an activity code and two layout flags in a modal dialog, then writes them to
 * user options. NewAcitivity and UpdateActivity are the entry points: each builds the dialog,
 * shows it, and turns its result into option writes. The activity list under the key and the
 * per-activity entry under "key_activity" must be kept in step: adding writes both, and removing
 * deletes the activity from the list and clears its entry. The combo box offers codes gathered by
 * ActivityCodes. The editing constructor locks the code so that only the flags can change.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Schema;
using EDGE.CustomForms.Model;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDP;

namespace EDGE.CustomForms.Forms
{
    /// <summary>
    /// Chooses an activity (parameter code) for an activity section and its layout. OK saves, Abort removes the section.
    /// A section is stored as "activity|complex layout|code in title" under "&lt;key&gt;_&lt;activity&gt;", and the list of
    /// activities as "A|B" under the key.
    /// </summary>
    public class ActivitySectionSelector : Form
    {
        /// <summary>
        /// These names the format's EDD must contain for activity codes to be offered. If either is
        /// missing, the combo box starts empty.
        /// </summary>
        private const string TABLE_LOC_PARAM = "LocationParameter_v1";
        private const string COLUMN_PARAMETER_CODE = "parameter_code";

        private readonly ComboBox _activity = new ComboBox { Dock = DockStyle.Top };
        private readonly CheckBox _complexLayout = new CheckBox { Text = "Date/time, measured by, unit and remark", Dock = DockStyle.Top, AutoSize = true };
        private readonly CheckBox _codePlusRemarkTitle = new CheckBox { Text = "Code in title", Dock = DockStyle.Top, AutoSize = true };
        /// <summary>
        /// Returns Abort so that callers can tell removal apart from Cancel. It stays disabled
        /// until the editing constructor turns it on.
        /// </summary>
        private readonly Button _remove = new Button { Text = "Remove", DialogResult = DialogResult.Abort, Enabled = false };

        public ActivitySectionSelector(Format format, string formKey)
        {
            Text = "Activity section";
            StartPosition = FormStartPosition.CenterParent;
            // The height leaves room for about eight lines of text, plus 40 pixels for the button
            // row.
            ClientSize = new Size(360, 8 * Font.Height + 40);
            _activity.Items.AddRange(ActivityCodes(format).Cast<object>().ToArray());
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            // The panel flows right to left, so Cancel sits rightmost, then OK, then Remove.
            buttons.Controls.AddRange(new Control[] { cancel, ok, _remove });
            // Controls are added in reverse of their visual order. Controls added later are docked
            // first, so the label ends up at the top, followed by the combo box and then the two
            // checkboxes.
            Controls.Add(_codePlusRemarkTitle);
            Controls.Add(_complexLayout);
            Controls.Add(_activity);
            Controls.Add(new Label { Text = "Activity", Dock = DockStyle.Top, AutoSize = true });
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Edits an existing section, which can also be removed.
        /// </summary>
        public ActivitySectionSelector(Format format, string sectionId, bool complexLayout, bool codePlusRemarkTitle)
            : this(format, sectionId)
        {
            // The code is set as combo text even when it is not among the offered items. The box
            // is then disabled, so the section's key cannot change while editing.
            Activity = sectionId;
            _activity.Enabled = false;
            ComplexLayout = complexLayout;
            CodePlusRemarkTitle = codePlusRemarkTitle;
            _remove.Enabled = true;
        }

        public string Activity
        {
            // This is the combo text, not the selected item, so a code typed by hand is also
            // accepted.
            get { return _activity.Text; }
            set { _activity.Text = value; }
        }

        public bool ComplexLayout
        {
            get { return _complexLayout.Checked; }
            set { _complexLayout.Checked = value; }
        }

        public bool CodePlusRemarkTitle
        {
            get { return _codePlusRemarkTitle.Checked; }
            set { _codePlusRemarkTitle.Checked = value; }
        }

        /// <summary>
        /// The parameter codes the format knows: the column's enumeration, then the codes in the EDD.
        /// </summary>
        private static List<string> ActivityCodes(Format format)
        {
            List<string> codes = new List<string>();
            // A null format, a missing table or a missing column gives an empty list.
            if (format != null && format.Edd.Tables.Contains(TABLE_LOC_PARAM) && format.Edd.Tables[TABLE_LOC_PARAM].Columns.Contains(COLUMN_PARAMETER_CODE))
            {
                DataTable table = format.Edd.Tables[TABLE_LOC_PARAM];
                // Enumeration values are read only when the column is an EddColumn whose
                // enumeration has restriction content.
                XmlSchemaSimpleTypeRestriction restriction = (table.Columns[COLUMN_PARAMETER_CODE] as EddColumn)?.Enumeration?.Content as XmlSchemaSimpleTypeRestriction;
                if (restriction != null)
                {
                    codes.AddRange(restriction.Facets.OfType<XmlSchemaEnumerationFacet>().Select(f => f.Value));
                }
                // Deleted rows and null codes are skipped.
                codes.AddRange(table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted && !r.IsNull(COLUMN_PARAMETER_CODE)).Select(r => r[COLUMN_PARAMETER_CODE].ToString()));
            }
            // Distinct keeps the first occurrence, so enumeration order wins. For example, an
            // enumeration [A,B] and rows [B,C] give [A,B,C].
            return codes.Distinct().ToList();
        }

        private static string SectionOption(ActivitySectionSelector selector)
        {
            // Booleans format as "True" or "False". For example, activity PH with only the complex
            // layout checked gives "PH|True|False", which UpdateActivity parses back.
            return string.Format("{0}|{1}|{2}", selector.Activity, selector.ComplexLayout, selector.CodePlusRemarkTitle);
        }

        /// <summary>
        /// Adds a section for the activity the user chooses; true when one was added.
        /// </summary>
        public static bool NewAcitivity(Format format, FormOptions formOptions, string key)
        {
            using (ActivitySectionSelector selector = new ActivitySectionSelector(format, key))
            {
                // Cancel, closing the dialog, or an empty activity writes nothing.
                if (selector.ShowDialog() != DialogResult.OK || string.IsNullOrEmpty(selector.Activity))
                {
                    return false;
                }
                // Empty entries are dropped from the stored list. The activity is appended only if
                // it is not already there, so the list never holds duplicates.
                List<string> activities = formOptions.GetUserOption(key).CreatSVList('|', StringSplitOptions.RemoveEmptyEntries);
                if (!activities.Contains(selector.Activity))
                {
                    activities.Add(selector.Activity);
                    formOptions.SetUserOption(key, activities.ToSVString("|"));
                }
                // This is written even when the activity was already listed, so re-adding an
                // activity overwrites its layout.
                formOptions.SetUserOption(key + "_" + selector.Activity, SectionOption(selector));
                return true;
            }
        }

        /// <summary>
        /// Edits the layout of the activity's section, or removes it; true when something changed.
        /// </summary>
        public static bool UpdateActivity(Format format, FormOptions formOptions, string key, string activityCode)
        {
            // The entry is split without dropping empty parts, so the flags stay at their
            // positions.
            List<string> settings = formOptions.GetUserOption(key + "_" + activityCode).CreatSVList('|');
            // Both flags are false unless the entry has exactly three parts. The comparison
            // ignores case, so "PH|True|false" gives true here and false for the code-in-title
            // flag.
            bool complexLayout = settings.Count == 3 && string.Equals(settings[1], bool.TrueString, StringComparison.OrdinalIgnoreCase);
            bool codeInTitle = settings.Count == 3 && string.Equals(settings[2], bool.TrueString, StringComparison.OrdinalIgnoreCase);
            using (ActivitySectionSelector selector = new ActivitySectionSelector(format, activityCode, complexLayout, codeInTitle))
            {
                // Any result other than OK or Abort, such as Cancel, returns false with no writes.
                DialogResult result = selector.ShowDialog();
                if (result == DialogResult.OK)
                {
                    formOptions.SetUserOption(key + "_" + activityCode, SectionOption(selector));
                    return true;
                }
                if (result == DialogResult.Abort)
                {
                    // Removal updates the activity list first. Writing null then clears the
                    // section's own entry.
                    List<string> activities = formOptions.GetUserOption(key).CreatSVList('|', StringSplitOptions.RemoveEmptyEntries);
                    activities.Remove(activityCode);
                    formOptions.SetUserOption(key, activities.ToSVString("|"));
                    formOptions.SetUserOption(key + "_" + activityCode, null);
                    return true;
                }
                return false;
            }
        }
    }
}
