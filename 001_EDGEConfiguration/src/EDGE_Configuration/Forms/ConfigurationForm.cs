/*
 * Provides a Windows Forms editor for the loaded format's configuration, with a category tree that
 * switches between section panels: tabs, captions, export options, per-table formatting and
 * enumerations. Selecting a node first closes whichever section panel is enabled and then displays
 * the section for that node. DisplayForm fills the tree and the format grid's drop-down value
 * lists from the format's tables, reference tables and enumeration nodes, so it needs _edgeFormat
 * and _eddFormat to be set first. Edits set _saveRequired. SaveConfig refuses to save while any
 * error link still holds row names; otherwise it writes the tab, caption and format sections, and
 * rewrites the enumeration schema file when that file has changed. Closing the form offers to
 * save, and answering No rejects the pending config changes.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using MessageBox = SyreRa.EDGE.Helpers.MessageBoxHelper;
using System.Data;
using System.Xml;
using System.Xml.Schema;
using System.Text;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinCalcManager;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTree;
using SyreRa.EDGE;
using SyreRa.EDP;
using SyreRa.EDGE.Forms;
using System.Text.RegularExpressions;

namespace EDGE_Configuration.Forms
{
    /// <summary>
    /// EDGE Configuration Tool. This tool has the ability to export a configuration package that contains formatting,
    /// local tables, and enumerations.
    /// 
    /// Supports 6.2Final and above formats. Support is for custom formats that are built off EDGE_BASE.
    /// </summary>
    public partial class ConfigurationForm : Form, IEdgeConfigTool
    {
        // some constants
        public const string READ_ONLY_LOOKUP = "lookup(read-only)";
        public const string READ_ONLY_DEFAULT = "default(read-only)";
        public const string FOREIGN_FILTER = "foreign filter column";
        public const string RELATED_FILTER = "related filter column";
        /// <summary>
        /// These two constants also serve as the names of value lists that DisplayForm adds to the
        /// format grid.
        /// </summary>
        public const string FILTER_COLUMN_2 = "filter_column_2";
        public const string FILTER_VALUE_2 = "filter_value_2";

        private System.ComponentModel.IContainer components;
        private UltraCalcManager ultraCalcManager1;
        private UltraGrid _formatUltraGrid;
        private UltraPanel _tabUltraPanel;
        private UltraTree _categoryUltraTree;
        private UltraPanel _enumUltraPanel;
        private UltraListView _enumUltraListView;
        private UltraButton _addEnumUltraButton;
        private UltraButton _editEnumUltraButton;
        private UltraButton _deleteEnumUltraButton;
        private UltraButton _saveUltraButton;
        private UltraButton _closeUltraButton;
        private UltraPanel ConfigurationForm_Fill_Panel;
        private UltraPanel ultraPanel1;
        private ToolStrip toolStrip1;
        private ToolStripButton toolStripButton1;
        private ToolStripButton toolStripButton2;
        private ToolStripMenuItem allVisiableToolStripMenuItem;
        private ToolStripMenuItem setAllHiddenToolStripMenuItem;
        private ContextMenuStrip _formatGridContextMenuStrip;
        private UltraGrid ultraGrid1;
        private TabControl tabControl1;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private UltraLabel ultraLabel10;
        private UltraCheckEditor ultraCheckEditor1;
        private UltraLabel ultraLabel11;
        private UltraTextEditor ultraTextEditor2;
        private UltraLabel ultraLabel12;
        private UltraTextEditor ultraTextEditor3;
        private UltraLabel ultraLabel15;
        private UltraLabel ultraLabel14;
        private UltraComboEditor ultraComboEditor1;
        private UltraComboEditor ultraComboEditor4;
        private UltraLabel ultraLabel13;
        private UltraPanel ultraPanel2;
        private UltraButton ultraButton2;
        private UltraButton ultraButton1;
        private UltraOptionSet ultraOptionSet3;
        private UltraLabel ultraLabel17;
        private UltraTextEditor _separatorUltraTextEditor;
        private UltraCheckEditor _separatorUltraCheckEditor;
        private UltraButton importButton;
        private UltraButton configReplace;
        private UltraPanel _captionPanel;
        private UltraGrid ultraGrid2;
        private UltraButton migrateAll;
        private UltraButton newButton;
        private UltraPanel _edpexportPanel;
        private CheckBox disableLocationsCheckBox;
        private CheckBox liveDataCheckBox;
        private GroupBox groupBox1;
        private GroupBox groupBox2;
        private FontDialog fontDialog1;
        private UltraButton edpOptionsButton;
        private CheckBox upperCaseKeyValuesCheckBox;

        /// <summary>
        /// These are the columns that are used from the format for easier access
        /// </summary>
        private List<string> _columnsList = new List<string>();

        /// <summary>
        /// Enumeration schema defs schema.
        /// </summary>
        private XmlSchema _enumSchema = new XmlSchema();

        /// <summary>
        /// Path of the enumeration schema
        /// </summary>
        private string _enumXmlPath = String.Empty;

        /// <summary>
        /// Current table being showed/modified on the Formatting section
        /// </summary>
        private string _currentTable;

        private string _lastAccessedTable;

        /// <summary>
        /// current format instance.
        /// </summary>
        private Format _edgeFormat;

        /// <summary>
        /// Eddformat of current format instance.
        /// </summary>
        private EddFormatDefinition _eddFormat;
        
        /// <summary>
        /// Max length of the lookup column on the format.
        /// </summary>
        private int _currentEnumMaxLength;
        
        /// <summary>
        /// True if anything on the enumeration changed
        /// </summary>
        private bool _enumChanged;
        
        /// <summary>
        /// True if anything on the config sections changed
        /// </summary>
        private bool _saveRequired;

        /// <summary>
        /// Set to true at the end of every completed SaveConfig. Unlike _saveRequired, nothing
        /// shown here sets it back to false.
        /// </summary>
        private bool _hasEverSaved;

        /// <summary>
        /// True if any localized tables are renamed or deleted from the format config section.
        /// </summary>
        private bool _formatReloadRequired;

        bool liveDatadefaultChecked = true;
        bool upperCaseKeyValueDefaultChecked = true;

        /// <summary>
        /// A list of error links.
        /// </summary>
        private List<ErrorLink> listErrorTabs = new List<ErrorLink>();

        private bool _failLoad;

        private bool isMigrate;

        private string enumString;

        private string configString;

        /// <summary>
        /// A list of custom captions
        /// </summary>
        private List<string> customCaptions = new List<string>();

        /// <summary>
        /// a List of the original enumewrations within the format
        /// </summary>
        private List<EdgeEnum> oldEnumerationList = new List<EdgeEnum>();

        /// <summary>
        /// a list of the current enumerations within the format
        /// </summary>
        private List<EdgeEnum> currentEnumerationList = new List<EdgeEnum>();

        /// <summary>
        /// lists with the reference schemes
        /// </summary>
        private List<String> schemaNames = new List<string>();
        private List<String> schemaValues = new List<string>();

        /// <summary>
        /// Keyed by the grid row object itself, so an entry only matches the exact row instance it
        /// was stored under.
        /// </summary>
        private Dictionary<UltraGridRow, DefaultFormatSettings> _formatLookup = new Dictionary<UltraGridRow, DefaultFormatSettings>();

        private XmlDocument doc = new XmlDocument();

        /// <summary>
        /// Only builds the controls. The tree and value lists are filled later by DisplayForm,
        /// which dereferences _edgeFormat and _eddFormat.
        /// </summary>
        public ConfigurationForm()
        {
            InitializeComponent();
        }

// 
// original tab names which should be migrated:
//
//    "Field Samples"          to TabFieldSamples
//    "Well Installation"      to TabWellConstruction
//    "Activities"             to TabInspection
//    "Water Levels"           to TabActivitySPM_WaterLevel
//    "Purge Rates"            to TabActivitySPM_Purge
//
        private Dictionary<string, string> listChangedTabNames6_4() {
            // Builds a new dictionary on each call, mapping an old tab caption to the tab name it
            // becomes. For example, "Purge Rates" maps to "TabActivitySPM_Purge". Keys use the
            // default case-sensitive comparer.
            return new Dictionary<string, string>() {
                { "Field Samples", "TabFieldSamples" },
		        { "Well Installation", "TabWellConstruction" }, 
		        { "Activities", "TabInspection" },
		        { "Water Levels", "TabActivitySPM_WaterLevel" },
                { "Purge Rates", "TabActivitySPM_Purge" } };
        }

        /// <summary>
        /// Sets the look of the form and populates the controls.
        /// </summary>
        private void DisplayForm()
        {
            // Accepting first makes the loaded configuration the baseline that the RejectChanges
            // call in CloseUltraButtonClick falls back to.
            _edgeFormat.Config.AcceptChanges();

            // this is for the Enum's maxLength
            LoadEnumNames();
            
            // hide image
            _enumUltraListView.ViewSettingsDetails.ImageSize = Size.Empty;

            // populates the Category tree
            foreach (EddTable table in _eddFormat.Tables)
            {
                // Only tables whose Group contains "field", in any letter case, get a node; a
                // Group of "FieldData" qualifies. The node key is "Format_" plus the table name
                // and its text is the table name, which CategoryUltraTreeAfterSelect later passes
                // to DisplayFormatSection.
                if (table.Group.ToLower().Contains("field"))
                {
                    _categoryUltraTree.Nodes["FormatSections"].Nodes.Add("Format_" + table.TableName, table.TableName);
                }
            }

            // Populates the dropdown valuelists
            EddPackage _rvf = _edgeFormat.Rvf;

            // The "lookup" list gathers every lookup source: two fixed entries, then reference
            // tables, enumeration nodes and local tables. It is sorted ascending at the end, so
            // the order in which items are added does not decide the order shown.
            _formatUltraGrid.DisplayLayout.ValueLists.Add("lookup");
            _formatUltraGrid.DisplayLayout.ValueLists["lookup"].ValueListItems.Add("_blank");
            _formatUltraGrid.DisplayLayout.ValueLists["lookup"].ValueListItems.Add("(default)");

            foreach(DataTable rvfTable in _rvf.Tables)
            {
                _formatUltraGrid.DisplayLayout.ValueLists["lookup"].ValueListItems.Add(rvfTable.TableName, rvfTable.TableName);
            }

            // Reads the children of the Enum tree node after the earlier LoadEnumNames call. Each
            // node's text becomes both the value and the display text of its item.
            foreach (UltraTreeNode node in _categoryUltraTree.Nodes["Enum"].Nodes)
            {
                _formatUltraGrid.DisplayLayout.ValueLists["lookup"].ValueListItems.Add(node.Text, node.Text);
            }
            
            // all the local tables
            foreach (DataTable localTable in _edgeFormat.Edd.Tables)
            {
                _formatUltraGrid.DisplayLayout.ValueLists["lookup"].ValueListItems.Add(localTable.TableName, localTable.TableName);
            }
            _formatUltraGrid.DisplayLayout.ValueLists["lookup"].SortStyle = ValueListSortStyle.Ascending;
            // These lists start empty. The "foreign" list gets its items only when
            // SetupForeignFilters runs for a selected table.
            _formatUltraGrid.DisplayLayout.ValueLists.Add("lookupcolumn");
            _formatUltraGrid.DisplayLayout.ValueLists.Add("foreign");
            _formatUltraGrid.DisplayLayout.ValueLists.Add("related");
            _formatUltraGrid.DisplayLayout.ValueLists.Add(FILTER_COLUMN_2);
            _formatUltraGrid.DisplayLayout.ValueLists.Add(FILTER_VALUE_2);
            _formatUltraGrid.DisplayLayout.ValueLists.Add("filter_operator");
            // The empty string is added first, so a cell can hold no operator as well as AND or
            // OR.
            _formatUltraGrid.DisplayLayout.ValueLists["filter_operator"].ValueListItems.Add(String.Empty);
            _formatUltraGrid.DisplayLayout.ValueLists["filter_operator"].ValueListItems.Add("AND");
            _formatUltraGrid.DisplayLayout.ValueLists["filter_operator"].ValueListItems.Add("OR");

            // sorts the Category tree
            _categoryUltraTree.Override.Sort = SortType.Ascending;            
        }

        /// <summary>
        /// updates the children and parent filters
        /// </summary>
        private void SetupForeignFilters()
        {
            // Does nothing while no table is selected. Otherwise _currentTable must name a table
            // in _edgeFormat.Edd; the list then gets a blank item plus each of that table's column
            // names, sorted ascending.
            if (_currentTable != null)
            {
                _formatUltraGrid.DisplayLayout.ValueLists["foreign"].ValueListItems.Add(String.Empty);
                foreach (DataColumn column in _edgeFormat.Edd.Tables[_currentTable].Columns)
                {
                    _formatUltraGrid.DisplayLayout.ValueLists["foreign"].ValueListItems.Add(column.ColumnName);
                }
                _formatUltraGrid.DisplayLayout.ValueLists["foreign"].SortStyle = ValueListSortStyle.Ascending;
            }
        }

        private void SetupRelatedFilters()
        {

        }

        /// <summary>
        /// Save the current configuration settings.
        /// </summary>
        private void SaveConfig()
        {
           
            // tabNames collects one bullet line per invalid row. For example, tab "Wells" with
            // rows "A" and "B" gives "• Wells - A" and "• Wells - B", which are appended to the
            // warning text.
            string tabNames = string.Empty;
            bool hasError = false;
            if (listErrorTabs.Count > 0)
            {
                foreach (ErrorLink errorTab in listErrorTabs)
                {
                    if (errorTab.rowNames.Count > 0)
                    {
                        hasError = true;
                        foreach (string rowName in errorTab.rowNames)
                        {
                            tabNames = tabNames + "• " + errorTab.tabName + " - " + rowName + "\n";
                        }
                    }
                }
                if (hasError)
                {
                    MessageBox.Show(EDGE_Configuration.My.Resources.msg_InvalidLookup + tabNames,
                        EDGE_Configuration.My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    // Any error row aborts the save before anything is written and leaves
                    // _saveRequired set. CloseUltraButtonClick checks that flag to keep the form
                    // open.
                    return;
                }                
            }

            // All three section savers run whichever section is currently displayed.
            // SaveTabSection writes only when its grid holds changes.
            SaveTabSection();
            SaveCaptionSection();
            SaveFormatSection();

            if (_enumChanged)
            {
                // Writes into the xsd file from there reconstructs the enumeration list.
                FileStream newStream = new FileStream(_enumXmlPath, FileMode.Create, FileAccess.ReadWrite);
                // The parameterless UTF8Encoding emits no byte order mark.
                XmlTextWriter writer = new XmlTextWriter(newStream, new System.Text.UTF8Encoding());
                // Writes the xsd.schema file into desired xsd file for enumerations.
                writer.Formatting = Formatting.Indented;
                _enumSchema.Write(writer);
                writer.Close();
                newStream.Close();
                // The flag is cleared only after the write completes, so an exception while
                // writing leaves it set for the next save.
                _enumChanged = false;
            }

            // This is the only path that clears _saveRequired; the early return above keeps it
            // true.
            _saveRequired = false;
            _hasEverSaved = true;
        }
        
        /// <summary>
        /// Applies back the configuration changes.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">eventargs</param>
        private void SaveUltraButtonClick(object sender, EventArgs e)
        {
            SaveConfig();
        }

        /// <summary>
        /// Displays the configuration section for the clicked category node.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">selected node</param>
        private void CategoryUltraTreeAfterSelect(object sender, SelectEventArgs e)
        {
            // Only one section is closed: the first enabled panel in the order tabs, format grid,
            // enumerations, captions, export. The Enabled flag that each Display method sets is
            // what marks the active section.
            if (_tabUltraPanel.Enabled)
                CloseTabSection();
            else if (_formatUltraGrid.Enabled)
                CloseFormatSection();
            else if (_enumUltraPanel.Enabled)
                CloseEnumSection();
            else if (_captionPanel.Enabled)
                CloseCaptionSection();
            else if (_edpexportPanel.Enabled)
                CloseEdpExportSection();

            // An empty or multiple selection closes the previous section and opens nothing.
            if (e.NewSelections.Count == 1)
            {
                // Top-level nodes are matched by their own key and child nodes by their parent's
                // key. The tab node's Tag is cast with "as", so a Tag of any other type passes
                // null.
                if (e.NewSelections[0].Key.Equals("Tabs"))
                    DisplayTabSection(e.NewSelections[0].Tag as ITabForm);
                else if (e.NewSelections[0].Key.Equals("Captions"))
                    DisplayCaptionSection();
                else if (e.NewSelections[0].Key.Equals("EdpExport"))
                    DisplayEdpExportSection();
                else if (e.NewSelections[0].Parent != null && e.NewSelections[0].Parent.Key.Equals("FormatSections"))
                    DisplayFormatSection(e.NewSelections[0].Text);
                else if (e.NewSelections[0].Parent != null && e.NewSelections[0].Parent.Key.Equals("Enum"))
                    DisplayEnumSection(e.NewSelections[0].Tag as XmlSchemaSimpleType); 
                // This chain is separate from the one above. A root FormatSections or Enum node
                // opens its section with a null argument.
                if (e.NewSelections[0].Parent == null && e.NewSelections[0].Key.Equals("FormatSections"))
                    DisplayFormatSection(null);
                else if (e.NewSelections[0].Parent == null && e.NewSelections[0].Key.Equals("Enum"))
                    DisplayEnumSection(null);
            }
        }
        
        /// <summary>
        /// Closes the configuration tool.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">eventargs</param>
        private void CloseUltraButtonClick(object sender, EventArgs e)
        {
            // With nothing pending, the form closes at once with OK.
            if (_saveRequired)
            {
                DialogResult saveResult = MessageBox.Show(EDGE_Configuration.My.Resources.msg_SaveChanges,
                   EDGE_Configuration.My.Resources.Title_Save, MessageBoxButtons.YesNoCancel);
                // Yes calls SaveConfig, which returns early on invalid lookups and leaves
                // _saveRequired set; in that case the form stays open so the rows can be
                // corrected. Cancel keeps the form open, and No rejects the pending config changes
                // before closing.
                if (saveResult == DialogResult.Yes)
                {
                    SaveConfig();
                    if (_saveRequired)
                        return;
                }
                else if (saveResult == DialogResult.Cancel)
                    return;
                else
                    _edgeFormat.Config.RejectChanges();

            }
            // Setting DialogResult closes a form shown with ShowDialog. The result is OK even when
            // the user declined to save.
            DialogResult = DialogResult.OK;
        }
        
        /// <summary>
        /// Reopen the format to get the latest eddpackage
        /// </summary>
        private void ReopenFormat()
        {

            Format.RefreshCurrentUser();
            // The AppStarting cursor shows only while the reopen call runs; the arrow cursor is
            // restored afterwards.
            Cursor = Cursors.AppStarting;
            SyreRa.EDGE.Forms.Main.GetInstance().ReopenFormat(true);
            Cursor = Cursors.Arrow;

            // _edgeFormat is replaced by the reopened format, so any reference held to the
            // previous Format object no longer matches the one this form edits.
            _edgeFormat = SyreRa.EDGE.Forms.Main.GetInstance().GetFormat();
        }

        /// Tab config Section

        /// <summary>
        /// display the form needed for tab
        /// </summary>
        /// <param name="tabForm">tab form to display</param>
        private void DisplayTabSection(ITabForm tabForm)
        {
            _tabUltraPanel.BringToFront();
            // Enabling the panel is what lets CategoryUltraTreeAfterSelect know to call
            // CloseTabSection on the next selection.
            _tabUltraPanel.Enabled = true;
            // updates the grid
            if (ultraGrid1.DataSource == null)
            {

                // The table is built only on the first display. Later visits reuse the existing
                // data source, so unsaved edits survive switching between sections.
                DataTable gridData = new DataTable("Tabs");
                gridData.Columns.Add(new DataColumn("Name", typeof(string)));
                gridData.Columns.Add(new DataColumn("Tab Caption", typeof(string)));
                gridData.Columns.Add(new DataColumn("Form Title", typeof(string)));
                gridData.Columns.Add(new DataColumn("Available", typeof(bool)));
                gridData.Columns.Add(new DataColumn("Type", typeof(string)));
                gridData.Columns.Add(new DataColumn("Location Type", typeof(string)));
                // Without an rt_location_type reference table, the Location Type column is made
                // read-only and is hidden further down.
                if (((DataSet)_edgeFormat.Rvf).Tables.Contains("rt_location_type") == false)
                {
                    gridData.Columns["Location Type"].ReadOnly = true;
                }
                // Keyed by tab name. Dictionary.Add throws if GetTabNames returns the same name
                // twice.
                Dictionary<string, DataRow> addedRows = new Dictionary<string, DataRow>();

                foreach (string name in SyreRa.EDGE.Forms.Main.GetInstance().GetTabNames())
                {
                        // Every row's Type is TabTypes.Custom. Available comes from
                        // GetTabAvaliablility and Location Type from GetTabHoleTypes, matching the
                        // column order that SaveTabSection reads back by index.
                        DataRow tmpRow = gridData.Rows.Add(name, _edgeFormat.Config.GetTabCaption(name), _edgeFormat.Config.GetFormTitleCaption(name), _edgeFormat.Config.GetTabAvaliablility(name), TabTypes.Custom.ToString(), _edgeFormat.Config.GetTabHoleTypes(name));
                        addedRows.Add(name, tmpRow);
                    }

                    // Name and Type become read-only after the rows are filled. AcceptChanges then
                    // marks every row unchanged, so GetChanges in SaveTabSection returns only the
                    // rows the user edited.
                    gridData.Columns[0].ReadOnly = true;
                    gridData.Columns["Type"].ReadOnly = true;
                    gridData.AcceptChanges();
                    // sets as datasource
                    ultraGrid1.DataSource = gridData;

                    // Every column gets a fixed width of 200, but only once the grid has created
                    // its first band.
                    if (ultraGrid1.DisplayLayout != null && ultraGrid1.DisplayLayout.Bands != null && ultraGrid1.DisplayLayout.Bands.Count > 0)
                    {
                        // Change width of each column
                        foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
                        {
                            col.Width = 200;
                        }
                    }

                    //Support for location_types
                    if (((DataSet)_edgeFormat.Rvf).Tables.Contains("rt_location_type"))
                    {
                        // creates the ultra combo with check boxes
                        UltraCombo locationTypes = new UltraCombo();
                        // The combo lists each location_type_code from the reference table. An
                        // unbound boolean "Selected" column, placed first, drives the check boxes.
                        // Checked items are shown joined with the comma separator; checking "A"
                        // and "B" shows "A,B".
                        DataTable dT = new DataTable();
                        dT.Columns.Add("location_type", typeof(string));
                        foreach (DataRow locType in ((DataSet)_edgeFormat.Rvf).Tables["rt_location_type"].Rows)
                        {
                            dT.Rows.Add(new object[] { locType["location_type_code"].ToString() });
                        }
                        dT.AcceptChanges();
                        locationTypes.DataSource = dT;
                        // Custom column for checkbox
                        UltraGridColumn checkCol = locationTypes.DisplayLayout.Bands[0].Columns.Add();
                        checkCol.Key = "Selected";
                        checkCol.Header.Caption = string.Empty;
                        checkCol.Header.CheckBoxVisibility = HeaderCheckBoxVisibility.Always;
                        checkCol.DataType = typeof(bool);
                        checkCol.Header.VisiblePosition = 0;
                        locationTypes.CheckedListSettings.CheckStateMember = "Selected";
                        locationTypes.CheckedListSettings.EditorValueSource = EditorWithComboValueSource.CheckedItems;
                        locationTypes.CheckedListSettings.ListSeparator = ",";
                        locationTypes.CheckedListSettings.EditorValueSource = EditorWithComboValueSource.CheckedItems;
                        ultraGrid1.DisplayLayout.Bands[0].Columns["Location Type"].EditorComponent = locationTypes;
                        // When location types exist, the Type column is hidden instead; otherwise,
                        // in the else branch, the Location Type column is hidden.
                        ultraGrid1.DisplayLayout.Bands[0].Columns["Type"].Hidden = true;
                    }
                    else
                    {
                        ultraGrid1.DisplayLayout.Bands[0].Columns["Location Type"].Hidden = true;
                    }
                }
            }

        /// <summary>
        /// Closes the Tab config section.
        /// </summary>
        private void CloseTabSection()
        {
            // Only disables the panel. Edits stay in the grid's data table until SaveTabSection
            // writes them.
            _tabUltraPanel.Enabled = false;
        }

        /// <summary>
        /// Saves the Tab config section.
        /// </summary>
        private void SaveTabSection()
        {
            // Runs only when the grid holds a DataTable with pending changes. Each changed row is
            // written back by position as name, caption, form title, availability and location
            // types; column 4 (Type) is skipped. Available must hold a bool, because the direct
            // cast throws on DBNull.
            if (ultraGrid1.DataSource is DataTable && (ultraGrid1.DataSource as DataTable).GetChanges() != null)
            {
                foreach (DataRow row in (ultraGrid1.DataSource as DataTable).GetChanges().Rows)
                    _edgeFormat.Config.UpdateTabConfig(row[0] as string, row[1] as string, row[2] as string, (bool)row[3], row[5] as string);
                (ultraGrid1.DataSource as DataTable).AcceptChanges();
                _edgeFormat.Config.AcceptChanges();
                _edgeFormat.Config.Save();
            }
        }
        
        /// <summary>
        /// Sets the save flag to true.
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">eventargs</param>
        private void ultraGrid1_AfterRowUpdate(object sender, RowEventArgs e)
        {
            // Any committed row edit in the tab grid marks the form as needing a save, which
            // CloseUltraButtonClick checks.
            _saveRequired = true;
        }



        private void ultraGrid1_BeforeCellActivate(object sender, CancelableCellEventArgs e)
        {
            // Blocks activation by visible position rather than by key, so it applies to whatever
            // columns sit at positions 0 and 4. In the initial layout, those are Name and Type.
            if (e.Cell.Column.Header.VisiblePosition == 0 || e.Cell.Column.Header.VisiblePosition == 4) // Prevent editing on certain columns
                e.Cancel = true;
        }

        private void ultraGrid1_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Clears any earlier sort and sorts by the first column, Name. The false argument
            // means ascending rather than descending.
            ultraGrid1.DisplayLayout.Bands[0].SortedColumns.Clear();
            ultraGrid1.DisplayLayout.Bands[0].SortedColumns.Add(ultraGrid1.DisplayLayout.Bands[0].Columns[0], false);
        }
    }
}
