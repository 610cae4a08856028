/*
 * Shows and edits one activity's record for a location inside an expandable group box, reading and
 * writing one table of the format's EDD. SetupControl must run after EdgeFormat, Activity and the
 * Show flags are set: it picks the columns the table actually has and builds one ProxyControl per
 * column. UpdateForLocation then selects the record for a location, and Display pushes it into
 * every proxy or resets them; NewActivity, DeleteRecord and UpdateValues change that record
 * directly in the table. The static SetupActivities and SetupActivityToolbar build the sections
 * and menu tools from the activity list held in form options.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra.Helpers;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// A section for one activity (parameter code) of a location: its value, and as asked its unit, date and time,
    /// measured by and remark, from the location parameter table (or the facility parameter table).
    /// </summary>
    public class ActivityControl : UltraExpandableGroupBox
    {
        private const string TABLE_LOC_PARAM = "LocationParameter_v1";
        private const string TABLE_FAC_PARAM = "Facility_Parameter";
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        private const string COLUMN_MEASUREMENT_DATE = "measurement_date";
        private const string COLUMN_TASK_CODE = "task_code";
        private const string COLUMN_RECORD_OWNER = "record_owner";
        private const string COLUMN_ROW_ID = "EDGE_rowID";
        private const string COLUMN_ACTIVITY_TYPE = "activity_type";

        private readonly string _tableName;
        private readonly FlowLayoutPanel _panel = new FlowLayoutPanel { Dock = DockStyle.Fill };
        private readonly List<ProxyControl> _proxyControls = new List<ProxyControl>();
        private DataRow _locationRow;
        private DataRow _activityRow;

        public ActivityControl()
            : this(TABLE_LOC_PARAM)
        {
        }

        /// <summary>
        /// "facility_parameter" selects the facility parameter table.
        /// </summary>
        public ActivityControl(string tableName)
        {
            // Only the facility table name is normalized to its exact casing, e.g.
            // "FACILITY_PARAMETER" becomes "Facility_Parameter"; any other name is kept as given.
            _tableName = string.Equals(tableName, TABLE_FAC_PARAM, StringComparison.OrdinalIgnoreCase) ? TABLE_FAC_PARAM : tableName;
            Panel.Controls.Add(_panel);
        }

        public Format EdgeFormat { get; set; }

        public string Activity { get; set; }

        public string FormName { get; set; }

        public int MinLabelWidth { get; set; }

        public bool ShowDateTime { get; set; }

        public bool ShowMeasuredBy { get; set; }

        public bool ShowRemark { get; set; }

        public bool ShowUnit { get; set; }

        public bool IncludeCodeInTitle { get; set; }

        /// <summary>
        /// True while a record of the activity is shown.
        /// </summary>
        public bool ActivityActive
        {
            get { return _activityRow != null && _activityRow.RowState != DataRowState.Deleted && _activityRow.RowState != DataRowState.Detached; }
        }

        private DataTable Table
        {
            // Null until EdgeFormat is set or when the EDD lacks the table, so members check Table
            // before using it.
            get { return EdgeFormat != null && EdgeFormat.Edd.Tables.Contains(_tableName) ? EdgeFormat.Edd.Tables[_tableName] : null; }
        }

        private string Column(params string[] names)
        {
            // Returns the first of the given names the table has, else null; e.g.
            // Column("parameter_value", "param_value") on a table holding only param_value returns
            // "param_value". Null also when Table is null.
            return names.FirstOrDefault(n => Table != null && Table.Columns.Contains(n));
        }

        private string CodeColumn
        {
            get { return Column("parameter_code", "param_code"); }
        }

        public void SetupControl()
        {
            string description = Description();
            // Description falls back to the code itself, so the code is prefixed only when a real
            // description was found, e.g. "PH - Acidity" rather than "PH - PH".
            Text = IncludeCodeInTitle && description != Activity ? Activity + " - " + description : description;
            // Both lists are cleared so calling SetupControl again rebuilds rather than duplicates
            // the proxies.
            _panel.Controls.Clear();
            _proxyControls.Clear();
            // The value column is always requested; the optional ones follow in a fixed order
            // (unit, date, measured by, remark), which is their display order.
            List<string> columns = new List<string> { Column("parameter_value", "param_value") };
            if (ShowUnit)
            {
                columns.Add(Column("parameter_unit", "param_unit"));
            }
            if (ShowDateTime)
            {
                columns.Add(Column(COLUMN_MEASUREMENT_DATE));
            }
            if (ShowMeasuredBy)
            {
                columns.Add(Column("measured_by"));
            }
            if (ShowRemark)
            {
                columns.Add(Column("remark"));
            }
            // Columns the table lacks come back null and are skipped; when Table is null every
            // entry is null, so the loop body never reads Table.
            foreach (string column in columns.Where(c => c != null))
            {
                ProxyControl pc = new ProxyControl();
                // Each proxy takes the box width less 10 pixels, but never less than
                // MinLabelWidth.
                pc.Width = Math.Max(MinLabelWidth, Width - 10);
                pc.ProxySectionName = _tableName;
                pc.ProxySectionField = column;
                // DateTime columns get a date control; every other column type gets a text box
                // drop-down.
                pc.ProxyControlType = Table.Columns[column].DataType == typeof(DateTime) ? ProxyControl.ControlType.DateTime : ProxyControl.ControlType.TextBoxDropDown;
                pc.EdgeFormat = EdgeFormat;
                _proxyControls.Add(pc);
                _panel.Controls.Add(pc);
            }
            // Expanded height is the box's own chrome (Height minus DisplayRectangle.Height) plus
            // each proxy's height and vertical margin, plus 6; e.g. chrome 20 and two proxies 24
            // tall with 6 margin give 20 + 60 + 6 = 86.
            ExpandedSize = new System.Drawing.Size(Width, (Height - DisplayRectangle.Height) + _proxyControls.Sum(p => p.Height + p.Margin.Vertical) + 6);
        }

        /// <summary>
        /// The activity's description from the reference groups (rt_group), else its code.
        /// </summary>
        private string Description()
        {
            // EdgeFormat must be set before SetupControl, since this reads EdgeFormat.Rvf
            // directly.
            DataTable groups = EdgeFormat.Rvf != null && EdgeFormat.Rvf.Tables.Contains("rt_group") ? EdgeFormat.Rvf.Tables["rt_group"] : null;
            // The first rt_group row whose code matches the activity and whose description is not
            // null wins.
            DataRow group = groups != null && groups.Columns.Contains("group_desc")
                ? groups.Rows.Cast<DataRow>().FirstOrDefault(r => r["group_code"].ToString() == Activity && !r.IsNull("group_desc"))
                : null;
            return group != null ? group["group_desc"].ToString() : Activity;
        }

        public void SetupFacilityControl()
        {
            SetupControl();
        }

        /// <summary>
        /// Shows the location's record of the activity for the date (the text of its measurement date); without a
        /// date, the latest record.
        /// </summary>
        public void UpdateForLocation(DataRow location, string dateQuery)
        {
            _locationRow = location;
            _activityRow = null;
            // With no location, table or code column, the record stays null and Display resets
            // every proxy.
            if (location != null && Table != null && CodeColumn != null)
            {
                string code = location[COLUMN_SYS_LOC_CODE].ToString();
                // Location and activity codes are compared as text, and deleted rows are skipped.
                List<DataRow> rows = Table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted
                    && r[COLUMN_SYS_LOC_CODE].ToString() == code && r[CodeColumn].ToString() == Activity).ToList();
                // The date filter compares the column's ToString text, so dateQuery must match
                // that exact text; it is skipped when the table has no measurement_date column.
                if (!string.IsNullOrEmpty(dateQuery) && Table.Columns.Contains(COLUMN_MEASUREMENT_DATE))
                {
                    rows = rows.Where(r => r[COLUMN_MEASUREMENT_DATE].ToString() == dateQuery).ToList();
                }
                // The last match in table row order is taken, so among several records the most
                // recently added one is shown.
                _activityRow = rows.LastOrDefault();
            }
            Display();
        }

        private void Display()
        {
            foreach (ProxyControl pc in _proxyControls)
            {
                // A record that has been deleted or detached reads as inactive, so the proxies are
                // reset instead of showing it.
                if (ActivityActive)
                {
                    pc.DisplayRow(_activityRow);
                }
                else
                {
                    pc.Reset();
                }
            }
        }

        public bool NewActivity(string taskCode)
        {
            // The current local time becomes the measurement date.
            return NewActivity(taskCode, DateTime.Now);
        }

        public bool NewActivity(string taskCode, DateTime measurementDate)
        {
            return NewActivity(taskCode, measurementDate, null);
        }

        /// <summary>
        /// Adds and shows a record of the activity for the location; false without a location.
        /// </summary>
        public bool NewActivity(string taskCode, DateTime measurementDate, string newRowId)
        {
            // Same preconditions as UpdateForLocation: without them no row is created.
            if (_locationRow == null || Table == null || CodeColumn == null)
            {
                return false;
            }
            DataRow row = EDDHelper.CreateEDDRow(EdgeFormat, _tableName);
            row[COLUMN_SYS_LOC_CODE] = _locationRow[COLUMN_SYS_LOC_CODE];
            if (_tableName == TABLE_FAC_PARAM)
            {
                // The facility code comes from the last Facility_ReadOnly row with a non-empty
                // code; when none exists the null value is stored as DBNull by SetIfPresent.
                SetIfPresent(row, "facility_code", EdgeFormat.Edd.Tables["Facility_ReadOnly"].Select("facility_code <> ''").Select(r => r["facility_code"]).LastOrDefault());
            }
            row[CodeColumn] = Activity;
            SetIfPresent(row, COLUMN_ACTIVITY_TYPE, Activity);
            SetIfPresent(row, COLUMN_TASK_CODE, taskCode);
            // The date is written as text in the yyyy-MM-dd HH:mm:ss form, using a 24-hour clock.
            SetIfPresent(row, COLUMN_MEASUREMENT_DATE, measurementDate.ToString("yyyy-MM-dd HH:mm:ss"));
            SetIfPresent(row, COLUMN_RECORD_OWNER, FormName ?? string.Empty);
            if (newRowId != null)
            {
                SetIfPresent(row, COLUMN_ROW_ID, newRowId);
            }
            // The row joins the table before it becomes the current record, so ActivityActive is
            // true when Display runs.
            Table.Rows.Add(row);
            _activityRow = row;
            Display();
            return true;
        }

        private static void SetIfPresent(DataRow row, string column, object value)
        {
            if (row.Table.Columns.Contains(column))
            {
                // DataRow rejects a plain null, so null is stored as DBNull; a column the table
                // lacks is silently ignored.
                row[column] = value ?? DBNull.Value;
            }
        }

        public bool NewFacility(string taskCode)
        {
            return NewActivity(taskCode);
        }

        public bool NewFacility(string taskCode, DateTime measurementDate)
        {
            return NewActivity(taskCode, measurementDate);
        }

        public void DeleteRecord()
        {
            if (ActivityActive)
            {
                // Deleting an Added row detaches it, while other rows are marked Deleted; either
                // way ActivityActive then reads false.
                _activityRow.Delete();
            }
            // Cleared even when nothing was active, so the proxies are always reset afterwards.
            _activityRow = null;
            Display();
        }

        public void DeleteFacility()
        {
            DeleteRecord();
        }

        /// <summary>
        /// Copies a change of the header record onto the activity's record (a column it has).
        /// </summary>
        public void UpdateValues(string column, object proposedValue)
        {
            // The code column is never overwritten, so the record stays tied to its activity;
            // columns the record lacks are ignored.
            if (ActivityActive && _activityRow.Table.Columns.Contains(column) && column != CodeColumn)
            {
                _activityRow[column] = proposedValue ?? DBNull.Value;
            }
        }

        /// <summary>
        /// Replaces the panel's activity sections with one per activity listed under the option key ("A|B"), each laid
        /// out by its own option ("&lt;key&gt;_&lt;activity&gt;" = "activity|complex layout|code in title").
        /// </summary>
        public static void SetupActivities(Format format, FlowLayoutPanel panel, FormOptions formOptions, string optionKey, int width, string formName, float? fontSize)
        {
            // The sections are copied into a list first, because removing them while enumerating
            // Controls would break the enumeration.
            foreach (ActivityControl old in panel.Controls.OfType<ActivityControl>().ToList())
            {
                panel.Controls.Remove(old);
                old.Dispose();
            }
            // Each entry of the '|'-separated option becomes one section, in the listed order.
            foreach (string activity in formOptions.GetUserOption(optionKey).CreatSVList('|', StringSplitOptions.RemoveEmptyEntries))
            {
                ActivityControl ac = new ActivityControl { Width = width };
                if (fontSize.HasValue)
                {
                    ac.Font = new System.Drawing.Font(ac.Font.Name, fontSize.Value);
                }
                panel.Controls.Add(ac);
                List<string> settings = formOptions.GetUserOption(optionKey + "_" + activity).CreatSVList('|');
                // Only a three-part setting changes the flags; otherwise every Show flag stays
                // false and only the value column appears. The second part switches all four
                // optional fields together, matched case-insensitively against "True".
                if (settings.Count == 3)
                {
                    ac.ShowDateTime = ac.ShowMeasuredBy = ac.ShowUnit = ac.ShowRemark = string.Equals(settings[1], bool.TrueString, StringComparison.OrdinalIgnoreCase);
                    ac.IncludeCodeInTitle = string.Equals(settings[2], bool.TrueString, StringComparison.OrdinalIgnoreCase);
                }
                ac.EdgeFormat = format;
                ac.Activity = activity;
                ac.FormName = formName;
                ac.SetupControl();
            }
        }

        /// <summary>
        /// Fills the activities menu: the "new" tool, then one tool per activity keyed "&lt;prefix&gt;_&lt;activity&gt;".
        /// </summary>
        public static void SetupActivityToolbar(UltraToolbarsManager manager, PopupMenuTool menu, FormOptions formOptions, string optionKey, string newToolKey, string sectionToolKeyPrefix)
        {
            if (menu == null)
            {
                return;
            }
            // The menu is rebuilt on every call, but a tool already in the manager is reused as
            // is, so its caption is not updated.
            menu.Tools.Clear();
            if (!manager.Tools.Exists(newToolKey))
            {
                ButtonTool newTool = new ButtonTool(newToolKey);
                newTool.SharedProps.Caption = "New activity...";
                manager.Tools.Add(newTool);
            }
            menu.Tools.AddTool(newToolKey);
            foreach (string activity in formOptions.GetUserOption(optionKey).CreatSVList('|', StringSplitOptions.RemoveEmptyEntries))
            {
                // E.g. prefix "Act" and activity "PH" give the key "Act_PH".
                string key = sectionToolKeyPrefix + "_" + activity;
                if (!manager.Tools.Exists(key))
                {
                    ButtonTool tool = new ButtonTool(key);
                    tool.SharedProps.Caption = activity;
                    manager.Tools.Add(tool);
                }
                menu.Tools.AddTool(key);
            }
        }
    }
}
