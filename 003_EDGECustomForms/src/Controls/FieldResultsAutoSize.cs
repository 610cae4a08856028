/*
 * A WinForms user control that lists field readings for one sample in an Infragistics grid, which
 * a DataTableProxyMulti binds and filters, with a toolbar for adding and removing readings,
 * locking the analyte choice, autofit and refresh. Handler_AfterFormatOpened builds the analyte
 * (MAG) menu manager, the optional sensor tools and the Show menu manager, which UpdateData and
 * the EDD handlers rely on later. SetupResult configures the proxy tables and binds the grid.
 * UpdateData is then called for each selected sample row: it filters master rows by
 * sys_sample_code and chooses which result groups appear. The lock state and the locked analyte
 * list are stored as FormOptions user options, under keys that GetFullKey suffixes with
 * SettingsUniqueKey.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Model;
using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDGE.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;
using System.Linq;

namespace EDGE.CustomForms.Controls
{
    public class FieldResultsAutoSize : UserControl
    {
        /// <summary>
        /// Enum setting name that MagShortcuts passes to EnumSettingsHelper to build the shortcut
        /// list for the MAG menu.
        /// </summary>
        private const string SHORTCUT_KEY = "FieldParameterShortcut";
        /// <summary>
        /// User-option key for the lock state, stored as the text "True" or "False"; always passed
        /// through GetFullKey.
        /// </summary>
        private const string LOCKED = "Locked";
        private const string LOCKED_LIST = "lock.list";

        private FormOptions _formOptions;
        private DataRow _sampleRow;
        private AnalyteMagToolManager _analyteMagToolManager;
        private FieldResultShowToolManager _fieldResultShowToolManager;
        private SyreRa.EDGE.Format _edgeFormat;
        /// <summary>
        /// True after a sample with SPM data was shown, so that the next sample without SPM data
        /// restores the analyte selection instead of keeping the SPM groups.
        /// </summary>
        private bool _hasShownSPM;

        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _ultraToolbarsManager;
        private System.Windows.Forms.Panel _fieldResultsFillPanel;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FieldResultsAutoSize_Toolbars_Dock_Area_Left;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FieldResultsAutoSize_Toolbars_Dock_Area_Right;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FieldResultsAutoSize_Toolbars_Dock_Area_Bottom;
        private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _FieldResultsAutoSize_Toolbars_Dock_Area_Top;
        internal Infragistics.Win.UltraWinGrid.UltraGrid _resultUltraGrid;

        private readonly DataTableProxyMulti _proxyResults = new DataTableProxyMulti();
        /// <summary>
        /// Caption the lock tool should carry; UpdateData writes it back to the tool on every call,
        /// so this field and the caption must change together.
        /// </summary>
        private string _lockButtonName = "Lock";
        /// <summary>
        /// Lets the first non-SPM sample restore the saved analyte selection even when no SPM
        /// sample was shown before it.
        /// </summary>
        private bool _firstShow = true;
        /// <summary>
        /// Rows added with the Add button since the last UpdateData; ShowHideDetailRows is told to
        /// keep them visible, and UpdateData clears the list.
        /// </summary>
        private List<DataRow> _rowsAdded = new List<DataRow>();
        /// <summary>
        /// Sensor tools are on by default; a host can switch them off before
        /// Handler_AfterFormatOpened, which is the only place the flag is read.
        /// </summary>
        public FieldResultsAutoSize()
        {
            SensorToolSupport = true;
            InitializeComponent();
        }

        public FieldResultsAutoSize (FormOptions formOptions) : this()
        {
            _formOptions = formOptions;
        }

        public bool SensorToolSupport { get; set; }

        public FormOptions FormOptions
        {
            get { return _formOptions; }
            set { _formOptions = value; }
        }

        public DataTableProxyMulti Proxy
        {
            get { return _proxyResults; }
        }

        public string SettingsUniqueKey { get; set; }

        public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
        {
            // The proxy processes the opened EDD before the result groups are shown and the
            // analyte list and Show grid are refreshed from it.
            _proxyResults.Handler_AfterEddOpened(sender, e);
            List<string> listNoExist = null;
            _proxyResults.ShowResultGroups(ref listNoExist);
            _analyteMagToolManager.UpdateListOfSelectedAnalytes();
            _fieldResultShowToolManager.RefreshGrid();
        }

        public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
        {
            // _edgeFormat must be set first: MagShortcuts, passed as a delegate just below, reads
            // it, and UpdateData and AddCategoryResults use it later.
            _edgeFormat = e.Format;
            // The proxy's field parameter column is set before the proxy handles the format, and
            // the analyte manager is built on the same cas_rn column.
            _proxyResults.EddField_FieldParameter = "cas_rn";
            _proxyResults.Handler_AfterFormatOpened(sender, e);
            _analyteMagToolManager = new AnalyteMagToolManager("cas_rn", "Menu.MAG", null, _proxyResults);
            // Toolbars[0] is the single toolbar created in InitializeComponent, so the MAG and
            // sensor tools are added next to the Add/Remove buttons.
            _analyteMagToolManager.SetupAnalyteMagMenu("rt_mth_anl_group", "rt_mth_anl_group_member", e.Format, _ultraToolbarsManager, _ultraToolbarsManager.Toolbars[0], MagShortcuts);
            if (SensorToolSupport)
            {
                SensorToolManager.SetupSensorTools(_proxyResults, _ultraToolbarsManager, _ultraToolbarsManager.Toolbars[0], 50).SensorClicked += SensorClicked;
            }
            _fieldResultShowToolManager = new FieldResultShowToolManager(_proxyResults, GetParentForm(this), "show_row");
            _fieldResultShowToolManager.SetupShowMenu(_ultraToolbarsManager);
            // Runs last so that a persisted lock can restore analytes through the manager created
            // above.
            ResultsToolBar();
        }


        public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
        {
            ResultsToolBar();
            UpdateGridSize();
        }

        public void Handler_AfterTabSelected(object sender, ITabForm selectedTab, bool isCurrentTab)
        {
            _proxyResults.Handler_AfterTabSelected(sender, selectedTab, isCurrentTab);
        }

        public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
        {
            _proxyResults.Handler_BeforeEddOpened(sender, e);
        }

        private void _ultraToolbarsManager_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
        {
            // Cancelling stops the toolbar list dropdown from opening, so users cannot change
            // which toolbars are shown.
            e.Cancel = true;
        }

        /// <summary>
        /// Shows every analyte group whose group_type contains "Field" and whose owner matches the
        /// LIKE pattern in category, keyed by cas_rn; UpdateData passes patterns such as "%{X}%",
        /// which match owners that contain "{X}".
        /// </summary>
        private void AddCategoryResults(SyreRa.EDGE.Format format, DataTableProxyMulti resultTable, String category)
        {
            var drs = format.Rvf.Tables["rt_mth_anl_group"].Select(string.Format("group_type like '%Field%' and method_analyte_group_owner  like '{0}'", category));
            foreach (var dr in drs)
            {
                resultTable.ShowResultGroup(dr["method_analyte_group_code"].ToString(), "cas_rn", true, "Default");
            }
            
        }

        /// <summary>
        /// Must run after the control is placed inside an ITabForm: GetParentForm walks up the
        /// parents, and without one the grid is bound with a null form.
        /// </summary>
        public void SetupResult()
        {
            _proxyResults.PersistColumnOrder = true;
            _proxyResults.ShowColumnsSPM = false;
            _proxyResults.TableNameMaster = "FieldSample_v1";
            _proxyResults.TableNameDetail = "FieldResults_v1";
            _proxyResults.TableNameCalibration = "Equip_Calibration";
            _proxyResults.TableNameEquipment = "Equipment_v1";
            _proxyResults.TableSpm = DataTableProxyMulti.SpmTables.Both;
            _proxyResults.AddMappingMaster(SPMHelper.ReturnSampleSPMMapping());
            _proxyResults.CopyMasterToDetail("sample_matrix_code");
            _proxyResults.CopyMasterToDetail("field_lab_name_code");
            _proxyResults.ShowAllMasterColum = false;
            _proxyResults.UnitLock = false;
            _proxyResults.DefaultDeleteAnswerIsYes = false;
            // Two master sort columns are registered, sys_sample_code first and then result_date.
            _proxyResults.SortByColumnMaster("sys_sample_code");
            _proxyResults.SortByColumnMaster("result_date");
            _proxyResults.ShowRowGroup = true;
            _proxyResults.ShowRowUnit = true;
            _proxyResults.ShowRowEquipment = true;
            _proxyResults.ShowRowFraction = true;
            var form = GetParentForm(this) as Form;
            _proxyResults.AssignUltraGrid(ref _resultUltraGrid, ref form);
            _resultUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            _resultUltraGrid.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.AllRowsInBand);
            // When the lock was persisted, the button starts as "Unlock" so the next click
            // releases it; this check compares with "True" exactly.
            if (_formOptions != null && _formOptions.GetUserOption(GetFullKey(LOCKED)) == "True")
            {
                _ultraToolbarsManager.Tools["lock"].SharedProps.Caption = "Unlock";
                _lockButtonName = "Unlock";
                
            }
            // After sensor data is imported, the detail rows that are shown or hidden are worked
            // out again.
            _proxyResults.AfterSensorDataImport += _proxyResults_AfterSensorDataImport;
            _ultraToolbarsManager.ToolbarSettings.AllowCustomize = DefaultableBoolean.False;


        }

        void _proxyResults_AfterSensorDataImport(object sender)
        {
            _proxyResults.ShowHideDetailRows();
        }

        /// <summary>
        /// With a sample row, enables the toolbar and grid, filters master rows to that sample and,
        /// unless ignoreMagUpdates is set, chooses the result groups: SPM groups for an SPM sample,
        /// a restored selection when leaving SPM or on the first show, plus purge-criteria groups.
        /// With null, it disables the toolbar and grid and hides the rows. Both paths end by
        /// setting the current master row and the lock caption.
        /// </summary>
        public void UpdateData(DataRow sampleRow, DataRow locationRow, bool ignoreMagUpdates = false, bool ignoreShowResultData = false)
        {

            if (sampleRow != null)
            {
                _ultraToolbarsManager.Enabled = _resultUltraGrid.Enabled = true;
                List<object> filterValue = UpdateResultsGridFilter(sampleRow);
                if (!ignoreMagUpdates)
                {
                    // The SPM branch needs the proxy to hold SPM data and SPMHelper to confirm
                    // this sample code in the EDD.
                    if (_proxyResults.HasSpmData() && SPMHelper.CheckSPMSampleRow(_edgeFormat.Edd, sampleRow["sys_sample_code"].ToString()))
                    {
                        _hasShownSPM = true;
                        List<string> listNoExist = null;
                        _proxyResults.ShowResultGroups(ref listNoExist);

                    }
                    else if (_hasShownSPM || _firstShow)
                    {
                        // Leaving an SPM sample, or showing the first sample, reloads the analytes
                        // stored under the locked-list key.
                        _hasShownSPM = false;
                        _firstShow = false;
                        AnalyteMagToolManager.RestoreAnalyte(GetParentForm(this), _proxyResults, _analyteMagToolManager,
                            _ultraToolbarsManager, GetFullKey(LOCKED_LIST));
                    }

                    // A location with purge criteria first resets the shown groups, then adds the
                    // Field groups whose owner contains "{criteria}"; for example criteria "A"
                    // gives the pattern "%{A}%".
                    if (locationRow != null && !locationRow.IsNull("alert_purge_criteria") &&
                        !String.IsNullOrEmpty(locationRow["alert_purge_criteria"].ToString()))
                    {
                        List<string> listNoExist = null;
                        _proxyResults.ShowResultGroups(ref listNoExist);
                        AddCategoryResults(_edgeFormat, _proxyResults, "%{" + locationRow["alert_purge_criteria"].ToString() + "}%");
                    }

                    if (!ignoreShowResultData)
                    {
                        // filterValue holds the sample code from UpdateResultsGridFilter, so
                        // detail results are narrowed to the same sample.
                        _proxyResults.FilterDetailTable_Result(ref filterValue);
                    }

                    if (_hasShownSPM)
                    {
                        // Runs only after the SPM branch above set the flag, so SPM results are
                        // filtered for SPM samples only.
                        _proxyResults.FilterDetailTable_Result_SPM(ref filterValue);
                    }
                }

                
               _analyteMagToolManager.UpdateListOfSelectedAnalytes();
                UpdateGridSize();
            }
            else
            {
                // The master filter is applied only while rows are visible, using the code
                // NO_SAMPLE, so the previous sample's rows disappear.
                _ultraToolbarsManager.Enabled = _resultUltraGrid.Enabled = false;
                if (_resultUltraGrid.Rows.VisibleRowCount > 0)
                {
                    var filterValues = new List<object>(new String[] {"NO_SAMPLE"});
                    _proxyResults.FilterMasterTable_Master("sys_sample_code", ref filterValues, true);
                }
            }

            // Runs on both paths, so a null sampleRow is also passed to the proxy.
            _proxyResults.SetCurrentMasterRow(sampleRow);
            _ultraToolbarsManager.Tools["lock"].SharedProps.Caption = _lockButtonName;
            // While locked, the saved analyte list is applied again after every sample change and
            // overrides the groups chosen above.
            if (_lockButtonName == "Unlock")
            {
                AnalyteMagToolManager.RestoreAnalyte(GetParentForm(this), _proxyResults, _analyteMagToolManager,
                        _ultraToolbarsManager, GetFullKey(LOCKED_LIST));
            }
            // Rows added for the previous sample no longer stay pinned visible after a new
            // UpdateData.
            _rowsAdded.Clear();
            _proxyResults.ShowHideDetailRows_KeepVisible = null;
            _proxyResults.ShowHideDetailRows();
        }

        /// <summary>
        /// Selects each grid row whose row maps to an EDD master row through GetEddMasterRow and
        /// deselects all others, so RemoveRows then removes exactly the rows that have an EDD
        /// match.
        /// </summary>
        public void Delete()
        {
            bool match = false;
            foreach (UltraGridRow row in _resultUltraGrid.Rows)
            {
                match = false;
                DataRowView masterView = row.ListObject as DataRowView;
                if (masterView != null && masterView.Row != null)
                {
                    DataRow masterRow = masterView.Row;
                    match = _proxyResults.GetEddMasterRow(ref masterRow) != null;
                }
                row.Selected = match;
            }
            _proxyResults.RemoveRows();
        }

        /// <summary>
        /// Walks up the Parent chain recursively and returns the first ITabForm ancestor, or null
        /// when it reaches the top.
        /// </summary>
        private ITabForm GetParentForm(Control parentControl)
        {
            if (parentControl.Parent is ITabForm)
            {
                return parentControl.Parent as ITabForm;
            }
            else if (parentControl.Parent != null)
            {
                return GetParentForm(parentControl.Parent);
            }
            return null;
        }

        /// <summary>
        /// With SettingsUniqueKey "B", "Locked" becomes "LockedB"; with a null or empty key the
        /// base key is used alone, so such controls share one option.
        /// </summary>
        private string GetFullKey(string key)
        {
            return String.IsNullOrEmpty(SettingsUniqueKey) ? key : key + SettingsUniqueKey;
        }

        void SensorClicked(object sender, EventArgs e)
        {
            UpdateGridSize();
        }

        private void _ultraToolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            // Focus moves to the grid before the action; the switch lowercases tool keys, so the
            // "Autofit" tool matches "autofit".
            _resultUltraGrid.Select();
            switch (e.Tool.Key.ToLower())
            {

                case "new_result_reading":
                    // Add does nothing until UpdateResultsGridFilter has stored a sample row.
                    if (_sampleRow != null)
                    {
                        var sampleRowList = new List<DataRow>(new[] { _sampleRow });
                        // New rows are added for the current sample, gathered in _rowsAdded, and
                        // kept visible when ShowHideDetailRows hides rows.
                        var newRows = _proxyResults.AddRows(ref sampleRowList, null, "location", true, null);
                       _rowsAdded.AddRange(newRows);
                        UpdateResultsGridFilter(_sampleRow);
                        _proxyResults.ShowHideDetailRows_KeepVisible = _rowsAdded;
                        _proxyResults.ShowHideDetailRows();
                        UpdateGridSize();
                    }
                    break;
                case "delete_result_reading":
                    _proxyResults.RemoveRows();
                    break;

                case "lock":
                    // The caption tells the state: "Lock" saves the MAG menu selection under the
                    // locked-list key and persists "True"; "Unlock" only persists "False" and
                    // leaves the saved list in place.
                    if (_ultraToolbarsManager.Tools["lock"].SharedProps.Caption == "Lock")
                    {
                        AnalyteMagToolManager.SaveAnalyte(GetParentForm(this),
                            _ultraToolbarsManager.Tools["Menu.MAG"] as PopupMenuTool, GetFullKey(LOCKED_LIST));
                        _ultraToolbarsManager.Tools["lock"].SharedProps.Caption = "Unlock";
                        _lockButtonName = "Unlock";
                        if (_formOptions != null)
                            _formOptions.SetUserOption(GetFullKey(LOCKED), "True");
                    }
                    else
                    {
                        _ultraToolbarsManager.Tools["lock"].SharedProps.Caption = "Lock";
                        _lockButtonName = "Lock";
                        if (_formOptions != null)
                            _formOptions.SetUserOption(GetFullKey(LOCKED), "False");
                    }
                    break;

                case "autofit":
                    // Toggles between filling the grid width and natural widths; in both cases
                    // columns are then sized to the content of all rows.
                    if (_resultUltraGrid.DisplayLayout.AutoFitStyle == AutoFitStyle.ResizeAllColumns)
                    {
                        _resultUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.None;
                        _resultUltraGrid.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.AllRowsInBand);
                    }
                    else
                    {
                        _resultUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
                        _resultUltraGrid.DisplayLayout.PerformAutoResizeColumns(false, PerformAutoSizeType.AllRowsInBand);
                    }
                    break;

                case "refresh":
                    _proxyResults.RefreshRowsVisible();
                    break;
            }
        }

        /// <summary>
        /// Puts a persisted lock into effect: sets the caption and restores the saved analytes.
        /// This comparison ignores case, and _lockButtonName is not changed, so a later UpdateData
        /// writes that field's caption back.
        /// </summary>
        private void ResultsToolBar()
        {
        
            if (_formOptions != null && _formOptions.GetUserOption(GetFullKey(LOCKED)).ToLower().Equals("true"))
            {
                _ultraToolbarsManager.Tools["lock"].SharedProps.Caption = "Unlock";
                AnalyteMagToolManager.RestoreAnalyte(GetParentForm(this), _proxyResults, _analyteMagToolManager,
                            _ultraToolbarsManager, GetFullKey(LOCKED_LIST));
            }

        }

        /// <summary>
        /// Called by the analyte manager through the delegate; it reads the _edgeFormat set in
        /// Handler_AfterFormatOpened.
        /// </summary>
        private List<string> MagShortcuts()
        {
          return  EnumSettingsHelper.GetEnumValueList(_edgeFormat, SHORTCUT_KEY);
        }

        private void UpdateGridSize()
        {
            // After GridSizer sizes the grid, 50 pixels are added to the height. When the global
            // AutosizeWidths option is on, this also turns ResizeAllColumns back on, undoing an
            // Autofit toggle.
            Helpers.GridSizer.AutoSizeGrid(_resultUltraGrid);
            _resultUltraGrid.Height = _resultUltraGrid.Height + 50;
            if (OptionsEdge.GetInstance().AutosizeWidths)
            {
                _resultUltraGrid.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            }

        }

        /// <summary>
        /// Records the row that the Add button uses and filters master rows on sys_sample_code; a
        /// null row gives an empty filter list, which UpdateData also reuses for the detail filter.
        /// </summary>
        private List<object> UpdateResultsGridFilter(DataRow sampleRow)
        {
            _sampleRow = sampleRow;
            var filterValue = new List<object>();
            if (sampleRow != null)
            {
                filterValue.Add(sampleRow["sys_sample_code"].ToString());
            }
            _proxyResults.FilterMasterTable_Master("sys_sample_code", ref filterValue, true);
            return filterValue;
        }

        /// <summary>
        /// Disposes the designer container, which owns the toolbars manager.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. Each toolbar button exists twice, once as an instance on the toolbar
        /// and once in the manager's Tools with its caption, and the keys must match the ToolClick
        /// switch and the Tools["lock"] lookups. The top dock area is 50 pixels high, which is why
        /// the fill panel starts at y = 50.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("_ultraToolbar");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_result_reading");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete_result_reading");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("refresh");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Autofit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("show_row");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_result_reading");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("delete_result_reading");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Autofit");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
            Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("show_row");
            Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("refresh");
            this._fieldResultsFillPanel = new System.Windows.Forms.Panel();
            this._resultUltraGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._ultraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
            this._fieldResultsFillPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._resultUltraGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._ultraToolbarsManager)).BeginInit();
            this.SuspendLayout();
            // 
            // _fieldResultsFillPanel
            // 
            this._fieldResultsFillPanel.AutoSize = true;
            this._fieldResultsFillPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this._fieldResultsFillPanel.Controls.Add(this._resultUltraGrid);
            this._fieldResultsFillPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this._fieldResultsFillPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this._fieldResultsFillPanel.Location = new System.Drawing.Point(0, 50);
            this._fieldResultsFillPanel.Name = "_fieldResultsFillPanel";
            this._fieldResultsFillPanel.Size = new System.Drawing.Size(663, 103);
            this._fieldResultsFillPanel.TabIndex = 0;
            // 
            // _resultUltraGrid
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this._resultUltraGrid.DisplayLayout.Appearance = appearance1;
            this._resultUltraGrid.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this._resultUltraGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this._resultUltraGrid.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this._resultUltraGrid.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this._resultUltraGrid.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this._resultUltraGrid.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this._resultUltraGrid.DisplayLayout.MaxColScrollRegions = 1;
            this._resultUltraGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this._resultUltraGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this._resultUltraGrid.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this._resultUltraGrid.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this._resultUltraGrid.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this._resultUltraGrid.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this._resultUltraGrid.DisplayLayout.Override.CellAppearance = appearance8;
            this._resultUltraGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this._resultUltraGrid.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this._resultUltraGrid.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this._resultUltraGrid.DisplayLayout.Override.HeaderAppearance = appearance10;
            this._resultUltraGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this._resultUltraGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this._resultUltraGrid.DisplayLayout.Override.RowAppearance = appearance11;
            this._resultUltraGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this._resultUltraGrid.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this._resultUltraGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this._resultUltraGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this._resultUltraGrid.DisplayLayout.UseFixedHeaders = true;
            this._resultUltraGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this._resultUltraGrid.Location = new System.Drawing.Point(0, 0);
            this._resultUltraGrid.Name = "_resultUltraGrid";
            this._resultUltraGrid.Size = new System.Drawing.Size(660, 100);
            this._resultUltraGrid.TabIndex = 11;
            this._resultUltraGrid.Text = "UltraGrid1";
            // 
            // _FieldResultsAutoSize_Toolbars_Dock_Area_Left
            // 
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 50);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.Name = "_FieldResultsAutoSize_Toolbars_Dock_Area_Left";
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 103);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Left.ToolbarsManager = this._ultraToolbarsManager;
            // 
            // _ultraToolbarsManager
            // 
            this._ultraToolbarsManager.DesignerFlags = 1;
            this._ultraToolbarsManager.DockWithinContainer = this;
            this._ultraToolbarsManager.LockToolbars = true;
            ultraToolbar1.DockedColumn = 0;
            ultraToolbar1.DockedRow = 0;
            buttonTool4.InstanceProps.IsFirstInGroup = true;
            popupMenuTool1.InstanceProps.IsFirstInGroup = true;
            ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool1,
            buttonTool2,
            buttonTool3,
            buttonTool4,
            buttonTool5,
            popupMenuTool1,
            popupMenuTool2});
            ultraToolbar1.Text = "_ultraToolbar";
            this._ultraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
            ultraToolbar1});
            buttonTool6.SharedPropsInternal.Caption = "Add";
            buttonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool7.SharedPropsInternal.Caption = "Remove";
            buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool8.SharedPropsInternal.Caption = "Lock";
            buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool9.SharedPropsInternal.Caption = "Autofit";
            buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            popupMenuTool3.SharedPropsInternal.Caption = "Analytes";
            popupMenuTool4.SharedPropsInternal.Caption = "Show";
            popupMenuTool4.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            buttonTool10.SharedPropsInternal.Caption = "Refresh";
            buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
            this._ultraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
            buttonTool6,
            buttonTool7,
            buttonTool8,
            buttonTool9,
            popupMenuTool3,
            popupMenuTool4,
            buttonTool10});
            this._ultraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this._ultraToolbarsManager_ToolClick);
            // 
            // _FieldResultsAutoSize_Toolbars_Dock_Area_Right
            // 
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(663, 50);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.Name = "_FieldResultsAutoSize_Toolbars_Dock_Area_Right";
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 103);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Right.ToolbarsManager = this._ultraToolbarsManager;
            // 
            // _FieldResultsAutoSize_Toolbars_Dock_Area_Top
            // 
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.Name = "_FieldResultsAutoSize_Toolbars_Dock_Area_Top";
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(663, 50);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Top.ToolbarsManager = this._ultraToolbarsManager;
            // 
            // _FieldResultsAutoSize_Toolbars_Dock_Area_Bottom
            // 
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 153);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.Name = "_FieldResultsAutoSize_Toolbars_Dock_Area_Bottom";
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(663, 0);
            this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom.ToolbarsManager = this._ultraToolbarsManager;
            // 
            // FieldResultsAutoSize
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this._fieldResultsFillPanel);
            this.Controls.Add(this._FieldResultsAutoSize_Toolbars_Dock_Area_Left);
            this.Controls.Add(this._FieldResultsAutoSize_Toolbars_Dock_Area_Right);
            this.Controls.Add(this._FieldResultsAutoSize_Toolbars_Dock_Area_Bottom);
            this.Controls.Add(this._FieldResultsAutoSize_Toolbars_Dock_Area_Top);
            this.Name = "FieldResultsAutoSize";
            this.Size = new System.Drawing.Size(663, 153);
            this._fieldResultsFillPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._resultUltraGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._ultraToolbarsManager)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
