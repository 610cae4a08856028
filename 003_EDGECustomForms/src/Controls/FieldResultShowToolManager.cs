/*
 * Adds five checkable entries to a toolbar popup menu, each showing or hiding part of a result
 * grid (date and location columns; equipment, unit and group-name rows), and stores each choice as
 * a per-form setting. SetupShowMenu hooks the click handler, builds the buttons under keys made of
 * the menu key, a comma and a setting name, then restores the saved states. ToolClicked cuts the
 * setting name back out of the clicked key, applies it to the table and saves it. Call
 * SetupShowMenu before RefreshGrid, because restoring looks up the buttons through the stored
 * toolbar manager.
 */
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using Infragistics.Win.UltraWinToolbars;

namespace EDGE.CustomForms.Controls
{
    public class FieldResultShowToolManager
    {
        /// <summary>
        /// Key of the existing popup menu; it is also the prefix of every button key built here.
        /// </summary>
        string _keyMenu = "show.menu";

        private const string DELIM_PROP = ",";
        private const string FIELD_SYS_LOC_CODE = "sys_loc_code";
        private const string VALUE_SHOW_ROW_EQUIP = "row.show.equip";
        private const string VALUE_SHOW_ROW_GROUP = "row.show.MAG";
        private const string VALUE_SHOW_ROW_UNIT = "row.show.unit";
        private const string VALUE_SHOW_DATE = "row.show.date";
        private const string VALUE_SHOW_LOCATION = "column.show.location";

        ITabForm _form;
        DataTableProxyMulti _resultTable;
        UltraToolbarsManager _ultraToolbarsManager;

        /// <summary>
        /// With this constructor the form stays null, so choices are neither saved nor restored.
        /// </summary>
        public FieldResultShowToolManager(DataTableProxyMulti resultTable)
        { _resultTable = resultTable; }

        public FieldResultShowToolManager(DataTableProxyMulti resultTable, ITabForm form, string keyMenu) : this(resultTable) {
            _keyMenu = keyMenu;
            _form = form;
        }

        public void SetupShowMenu(UltraToolbarsManager ultraToolbarsManager)
        {
            _ultraToolbarsManager = ultraToolbarsManager;
            // The handler is attached to the whole manager, so it receives clicks from every tool,
            // not only from this menu.
            _ultraToolbarsManager.ToolClick += new ToolClickEventHandler(ToolClicked);
            // The popup menu must already exist under this key, or adding the buttons below fails.
            PopupMenuTool popupTool = _ultraToolbarsManager.Tools[_keyMenu] as PopupMenuTool;
            // date
            StateButtonTool bt = new StateButtonTool(_keyMenu + DELIM_PROP + VALUE_SHOW_DATE);
            bt.SharedProps.Caption = "Date Column"; bt.Checked = false;
            ultraToolbarsManager.Tools.Add(bt);
            popupTool.Tools.AddTool(bt.Key);
            // Location
            bt = new StateButtonTool(_keyMenu + DELIM_PROP + VALUE_SHOW_LOCATION);
            bt.SharedProps.Caption = "Location Column"; bt.Checked = false;
            ultraToolbarsManager.Tools.Add(bt);
            popupTool.Tools.AddTool(bt.Key);

            // Equipment row
            bt = new StateButtonTool(_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_EQUIP);
            bt.SharedProps.Caption = "Equipment Row"; bt.Checked = false;
            ultraToolbarsManager.Tools.Add(bt);
            popupTool.Tools.AddTool(bt.Key);
            // Unit row
            bt = new StateButtonTool(_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_UNIT);
            bt.SharedProps.Caption = "Unit Row"; bt.Checked = false;
            ultraToolbarsManager.Tools.Add(bt);
            popupTool.Tools.AddTool(bt.Key);
            // Group row
            bt = new StateButtonTool(_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_GROUP);
            bt.SharedProps.Caption = "Group Name Row"; bt.Checked = false;
            ultraToolbarsManager.Tools.Add(bt);
            popupTool.Tools.AddTool(bt.Key);
            // Runs after all five buttons are added, because restoring indexes them by key.
            RestoreShowColumns(_form, _resultTable, _ultraToolbarsManager);
        }

        public void RefreshGrid() { RestoreShowColumns(_form, _resultTable, _ultraToolbarsManager); }

        private void ToolClicked(object sender, ToolClickEventArgs e)
        {
            // The prefix and type checks skip clicks on tools this class did not create.
            if (!e.Tool.Key.StartsWith(_keyMenu)) { return; }
            if (!(e.Tool is StateButtonTool)) { return; }
            StateButtonTool bt = e.Tool as StateButtonTool;
            // Skips the menu key plus the comma, e.g. key "show.menu,row.show.unit" gives
            // Substring(10) = "row.show.unit".
            string toolName = e.Tool.Key.Substring(_keyMenu.Length + 1);
            switch (toolName)
            {
                case VALUE_SHOW_ROW_EQUIP:
                    _resultTable.ShowResultEquipment(bt.Checked);
                    SaveSetting(VALUE_SHOW_ROW_EQUIP, bt.Checked);
                    break;
                case VALUE_SHOW_ROW_GROUP:
                    _resultTable.ShowResultGroup(bt.Checked);
                    SaveSetting(VALUE_SHOW_ROW_GROUP, bt.Checked);
                    break;
                case VALUE_SHOW_ROW_UNIT:
                    _resultTable.ShowResultUnit(bt.Checked);
                    SaveSetting(VALUE_SHOW_ROW_UNIT, bt.Checked);
                    break;
                case VALUE_SHOW_DATE:
                    _resultTable.ShowResultDate(bt.Checked);
                    SaveSetting(VALUE_SHOW_DATE, bt.Checked);
                    break;
                case VALUE_SHOW_LOCATION:
                    SaveSetting(VALUE_SHOW_LOCATION, bt.Checked);
                    // HideColumnMaster takes a hide flag, so the checked state is inverted:
                    // checked means shown.
                    _resultTable.HideColumnMaster( FIELD_SYS_LOC_CODE, !bt.Checked);
                    break;
                default:
                    break;
            }
        }

        private void SaveSetting(string settingName, bool value)
        {
            // Without a form there is nowhere to store the setting, so the change only affects the
            // grid.
            if ( _form != null)
            {
                Main.GetInstance().SetValueForFormatTab(ref _form, settingName, value.ToString());
            }
        }

        /// <summary>
        /// For each setting, reads the stored text, applies it to the table and syncs the button's
        /// check mark.
        /// </summary>
        private void RestoreShowColumns(ITabForm form, DataTableProxyMulti resultTable, UltraToolbarsManager ultraToolbarsManager)
        {
            if (form != null)
            {
                // Events stay off while Checked is set, so these changes do not run handlers such
                // as ToolClicked, which would save each value again.
                _ultraToolbarsManager.EventManager.AllEventsEnabled = false;

                // Values are stored as bool.ToString(), so bool.Parse reads them back; a missing
                // setting falls back to the given default.
                bool bValue = bool.Parse(Main.GetInstance().GetValueForFormatTab(ref form, VALUE_SHOW_ROW_EQUIP, bool.FalseString));
                resultTable.ShowResultEquipment(bValue);
                (ultraToolbarsManager.Tools[_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_EQUIP] as StateButtonTool).Checked = bValue;
                bValue = bool.Parse(Main.GetInstance().GetValueForFormatTab(ref form, VALUE_SHOW_ROW_GROUP, bool.FalseString));
                resultTable.ShowResultGroup(bValue);
                (ultraToolbarsManager.Tools[_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_GROUP] as StateButtonTool).Checked = bValue;
                // Unlike the other four, the unit row defaults to shown when no setting exists.
                bValue = bool.Parse(Main.GetInstance().GetValueForFormatTab(ref form, VALUE_SHOW_ROW_UNIT, bool.TrueString));
                resultTable.ShowResultUnit(bValue);
                (ultraToolbarsManager.Tools[_keyMenu + DELIM_PROP + VALUE_SHOW_ROW_UNIT] as StateButtonTool).Checked = bValue;
                bValue = bool.Parse(Main.GetInstance().GetValueForFormatTab(ref form, VALUE_SHOW_DATE, bool.FalseString));
                resultTable.ShowResultDate(bValue);
                (ultraToolbarsManager.Tools[_keyMenu + DELIM_PROP + VALUE_SHOW_DATE] as StateButtonTool).Checked = bValue;
                bValue = bool.Parse(Main.GetInstance().GetValueForFormatTab(ref form, VALUE_SHOW_LOCATION, bool.FalseString));
                // Inverted as in ToolClicked: a stored true means the location column is not
                // hidden.
                resultTable.HideColumnMaster(FIELD_SYS_LOC_CODE, !bValue);
                (ultraToolbarsManager.Tools[_keyMenu + DELIM_PROP + VALUE_SHOW_LOCATION] as StateButtonTool).Checked = bValue;
                // Events are turned back on only here at the end.
                _ultraToolbarsManager.EventManager.AllEventsEnabled = true;
            }
        }
    }
}
