using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinCalcManager;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTree;

namespace EDGE_Configuration.Forms
{
    public partial class ConfigurationForm
    {
        /// <summary>
        /// Creates the controls: the category tree on the left, one panel per section on the right (all disabled until
        /// their node is selected) and the command buttons at the bottom.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ultraCalcManager1 = new UltraCalcManager(this.components);
            this._categoryUltraTree = new UltraTree();
            this.ConfigurationForm_Fill_Panel = new UltraPanel();
            this._tabUltraPanel = new UltraPanel();
            this.ultraGrid1 = new UltraGrid();
            this._captionPanel = new UltraPanel();
            this.ultraGrid2 = new UltraGrid();
            this.ultraPanel1 = new UltraPanel();
            this.tabControl1 = new TabControl();
            this.tabPage1 = new TabPage();
            this.tabPage2 = new TabPage();
            this._formatUltraGrid = new UltraGrid();
            this.toolStrip1 = new ToolStrip();
            this.toolStripButton1 = new ToolStripButton();
            this.toolStripButton2 = new ToolStripButton();
            this._formatGridContextMenuStrip = new ContextMenuStrip(this.components);
            this.allVisiableToolStripMenuItem = new ToolStripMenuItem();
            this.setAllHiddenToolStripMenuItem = new ToolStripMenuItem();
            this.ultraLabel10 = new UltraLabel();
            this.ultraCheckEditor1 = new UltraCheckEditor();
            this.ultraPanel2 = new UltraPanel();
            this.ultraLabel11 = new UltraLabel();
            this.ultraTextEditor2 = new UltraTextEditor();
            this.ultraLabel14 = new UltraLabel();
            this.ultraComboEditor4 = new UltraComboEditor();
            this.ultraLabel15 = new UltraLabel();
            this.ultraComboEditor1 = new UltraComboEditor();
            this.ultraLabel12 = new UltraLabel();
            this.ultraTextEditor3 = new UltraTextEditor();
            this.ultraLabel13 = new UltraLabel();
            this.ultraOptionSet3 = new UltraOptionSet();
            this._enumUltraPanel = new UltraPanel();
            this.ultraLabel17 = new UltraLabel();
            this._enumUltraListView = new UltraListView();
            this._addEnumUltraButton = new UltraButton();
            this._editEnumUltraButton = new UltraButton();
            this._deleteEnumUltraButton = new UltraButton();
            this.ultraButton2 = new UltraButton();
            this.ultraButton1 = new UltraButton();
            this._separatorUltraCheckEditor = new UltraCheckEditor();
            this._separatorUltraTextEditor = new UltraTextEditor();
            this._edpexportPanel = new UltraPanel();
            this.groupBox1 = new GroupBox();
            this.disableLocationsCheckBox = new CheckBox();
            this.edpOptionsButton = new UltraButton();
            this.groupBox2 = new GroupBox();
            this.liveDataCheckBox = new CheckBox();
            this.upperCaseKeyValuesCheckBox = new CheckBox();
            this.newButton = new UltraButton();
            this.importButton = new UltraButton();
            this.configReplace = new UltraButton();
            this.migrateAll = new UltraButton();
            this._saveUltraButton = new UltraButton();
            this._closeUltraButton = new UltraButton();
            this.fontDialog1 = new FontDialog();
            FlowLayoutPanel buttonPanel = new FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // _categoryUltraTree
            // 
            this._categoryUltraTree.Dock = DockStyle.Left;
            this._categoryUltraTree.Width = 220;
            this._categoryUltraTree.Nodes.Add("Tabs", My.Resources.Tabs);
            this._categoryUltraTree.Nodes.Add("Captions", My.Resources.Captions);
            this._categoryUltraTree.Nodes.Add("EdpExport", My.Resources.EDPExport);
            this._categoryUltraTree.Nodes.Add("FormatSections", My.Resources.FormatSections);
            this._categoryUltraTree.Nodes.Add("Enum", My.Resources.Enumerations);
            this._categoryUltraTree.AfterSelect += this.CategoryUltraTreeAfterSelect;
            // 
            // _tabUltraPanel
            // 
            this._tabUltraPanel.Dock = DockStyle.Fill;
            this._tabUltraPanel.Enabled = false;
            this._tabUltraPanel.ClientArea.Controls.Add(this.ultraGrid1);
            this.ultraGrid1.Dock = DockStyle.Fill;
            this.ultraGrid1.AfterRowUpdate += this.ultraGrid1_AfterRowUpdate;
            this.ultraGrid1.BeforeCellActivate += this.ultraGrid1_BeforeCellActivate;
            this.ultraGrid1.InitializeLayout += this.ultraGrid1_InitializeLayout;
            // 
            // _captionPanel
            // 
            this._captionPanel.Dock = DockStyle.Fill;
            this._captionPanel.Enabled = false;
            this._captionPanel.ClientArea.Controls.Add(this.ultraGrid2);
            this.ultraGrid2.Dock = DockStyle.Fill;
            this.ultraGrid2.AfterRowUpdate += this.ultraGrid1_AfterRowUpdate;
            // 
            // ultraPanel1: the format section (column settings, location-file settings)
            // 
            this.toolStripButton1.Text = My.Resources.SetAllVisible;
            this.toolStripButton1.Click += this.ToolStripVisibleClick;
            this.toolStripButton2.Text = My.Resources.SetAllHidden;
            this.toolStripButton2.Click += this.ToolStripVisibleClick;
            this.toolStrip1.Items.AddRange(new ToolStripItem[] { this.toolStripButton1, this.toolStripButton2 });
            this.allVisiableToolStripMenuItem.Text = My.Resources.SetAllVisible;
            this.setAllHiddenToolStripMenuItem.Text = My.Resources.SetAllHidden;
            this._formatGridContextMenuStrip.Items.AddRange(new ToolStripItem[] { this.allVisiableToolStripMenuItem, this.setAllHiddenToolStripMenuItem });
            this._formatGridContextMenuStrip.ItemClicked += this.FormatUltraGridContextMenuStripItemClicked;
            this._formatUltraGrid.Dock = DockStyle.Fill;
            this._formatUltraGrid.ContextMenuStrip = this._formatGridContextMenuStrip;
            this._formatUltraGrid.ClickCell += this.FormatUltraGridClickCell;
            this._formatUltraGrid.AfterRowUpdate += this.FormatUltraGridAfterRowUpdate;
            this.tabPage1.Text = My.Resources.FormatSections;
            this.tabPage1.Controls.Add(this._formatUltraGrid);
            this.tabPage1.Controls.Add(this.toolStrip1);
            this.ultraLabel10.Text = My.Resources.FileAttachment;
            this.ultraLabel10.SetBounds(10, 10, 300, 20);
            this.ultraCheckEditor1.Text = My.Resources.FileAttachmentEnabled;
            this.ultraCheckEditor1.SetBounds(10, 35, 300, 22);
            this.ultraCheckEditor1.CheckedChanged += this.FileAttachUltraCheckEditorCheckedChanged;
            this.ultraLabel11.Text = My.Resources.PlaceType;
            this.ultraLabel11.SetBounds(0, 5, 150, 20);
            this.ultraTextEditor2.SetBounds(160, 5, 200, 22);
            this.ultraLabel14.Text = My.Resources.PlaceCode;
            this.ultraLabel14.SetBounds(0, 35, 150, 20);
            this.ultraComboEditor4.SetBounds(160, 35, 200, 22);
            this.ultraLabel15.Text = My.Resources.PlaceSubCode;
            this.ultraLabel15.SetBounds(0, 65, 150, 20);
            this.ultraComboEditor1.SetBounds(160, 65, 200, 22);
            this.ultraLabel12.Text = My.Resources.Filters;
            this.ultraLabel12.SetBounds(0, 95, 150, 20);
            this.ultraTextEditor3.SetBounds(160, 95, 200, 22);
            this.ultraLabel13.Text = My.Resources.MonitorPictureFolder;
            this.ultraLabel13.SetBounds(0, 125, 150, 20);
            this.ultraOptionSet3.Items.Add(true, My.Resources.Yes);
            this.ultraOptionSet3.Items.Add(false, My.Resources.No);
            this.ultraOptionSet3.SetBounds(160, 125, 200, 50);
            this.ultraPanel2.SetBounds(30, 65, 400, 190);
            this.ultraPanel2.ClientArea.Controls.AddRange(new Control[] { this.ultraLabel11, this.ultraTextEditor2, this.ultraLabel14, this.ultraComboEditor4,
                this.ultraLabel15, this.ultraComboEditor1, this.ultraLabel12, this.ultraTextEditor3, this.ultraLabel13, this.ultraOptionSet3 });
            this.tabPage2.Text = My.Resources.FileAttachment;
            this.tabPage2.Controls.AddRange(new Control[] { this.ultraLabel10, this.ultraCheckEditor1, this.ultraPanel2 });
            this.tabControl1.Dock = DockStyle.Fill;
            this.tabControl1.TabPages.AddRange(new TabPage[] { this.tabPage1, this.tabPage2 });
            this.ultraPanel1.Dock = DockStyle.Fill;
            this.ultraPanel1.Enabled = false;
            this.ultraPanel1.ClientArea.Controls.Add(this.tabControl1);
            // 
            // _enumUltraPanel
            // 
            this.ultraLabel17.Text = My.Resources.EnumerationValues;
            this.ultraLabel17.SetBounds(10, 10, 300, 20);
            this._enumUltraListView.SetBounds(10, 35, 320, 300);
            this._enumUltraListView.ItemSelectionChanged += this.EnumUltraListViewItemSelectionChanged;
            this._addEnumUltraButton.Text = My.Resources.AddToList;
            this._addEnumUltraButton.SetBounds(340, 35, 100, 25);
            this._addEnumUltraButton.Click += this.AddEnumUltraButtonultraButtonClick;
            this._editEnumUltraButton.Text = My.Resources.Edit;
            this._editEnumUltraButton.SetBounds(340, 65, 100, 25);
            this._editEnumUltraButton.Enabled = false;
            this._editEnumUltraButton.Click += this.EditEnumUltraButtonClick;
            this._deleteEnumUltraButton.Text = My.Resources.Delete;
            this._deleteEnumUltraButton.SetBounds(340, 95, 100, 25);
            this._deleteEnumUltraButton.Enabled = false;
            this._deleteEnumUltraButton.Click += this.DeleteEnumUltraButtonClick;
            this.ultraButton2.Text = My.Resources.ValueUp;
            this.ultraButton2.SetBounds(340, 135, 100, 25);
            this.ultraButton2.Click += this.ultraButton2_Click;
            this.ultraButton1.Text = My.Resources.ValueDown;
            this.ultraButton1.SetBounds(340, 165, 100, 25);
            this.ultraButton1.Click += this.ultraButton1_Click;
            this._separatorUltraCheckEditor.Text = My.Resources.ColumnWithSpaces;
            this._separatorUltraCheckEditor.SetBounds(10, 345, 200, 22);
            this._separatorUltraCheckEditor.CheckedChanged += this._separatorUltraCheckEditor_CheckedChanged;
            this._separatorUltraTextEditor.SetBounds(220, 345, 110, 22);
            this._separatorUltraTextEditor.ValueChanged += this._separatorUltraTextEditor_ValueChanged;
            this._enumUltraPanel.Dock = DockStyle.Fill;
            this._enumUltraPanel.Enabled = false;
            this._enumUltraPanel.ClientArea.Controls.AddRange(new Control[] { this.ultraLabel17, this._enumUltraListView, this._addEnumUltraButton, this._editEnumUltraButton,
                this._deleteEnumUltraButton, this.ultraButton2, this.ultraButton1, this._separatorUltraCheckEditor, this._separatorUltraTextEditor });
            // 
            // _edpexportPanel
            // 
            this.disableLocationsCheckBox.Text = My.Resources.DisableLocations;
            this.disableLocationsCheckBox.SetBounds(10, 20, 350, 22);
            this.disableLocationsCheckBox.CheckedChanged += this.disableLocationsCheckBox_CheckedChanged;
            this.edpOptionsButton.Text = My.Resources.EDPOptions;
            this.edpOptionsButton.SetBounds(10, 50, 150, 25);
            this.edpOptionsButton.Click += this.edpOptionsButton_Click;
            this.groupBox1.Text = My.Resources.EDPExport;
            this.groupBox1.SetBounds(10, 10, 400, 90);
            this.groupBox1.Controls.AddRange(new Control[] { this.disableLocationsCheckBox, this.edpOptionsButton });
            this.liveDataCheckBox.Text = My.Resources.LiveDataEnabled;
            this.liveDataCheckBox.SetBounds(10, 20, 350, 22);
            this.liveDataCheckBox.Checked = true;
            this.liveDataCheckBox.CheckedChanged += this.liveDataCheckBox_CheckedChanged;
            this.upperCaseKeyValuesCheckBox.Text = My.Resources.ConvertKeyFields;
            this.upperCaseKeyValuesCheckBox.SetBounds(10, 50, 350, 22);
            this.upperCaseKeyValuesCheckBox.CheckedChanged += this.upperCaseKeyValuesCheckBox_CheckedChanged;
            this.groupBox2.SetBounds(10, 110, 400, 85);
            this.groupBox2.Controls.AddRange(new Control[] { this.liveDataCheckBox, this.upperCaseKeyValuesCheckBox });
            this._edpexportPanel.Dock = DockStyle.Fill;
            this._edpexportPanel.Enabled = false;
            this._edpexportPanel.ClientArea.Controls.AddRange(new Control[] { this.groupBox1, this.groupBox2 });
            // 
            // buttons
            // 
            this.newButton.Text = My.Resources.News;
            this.newButton.Click += this.newButton_Click;
            this.importButton.Text = My.Resources.UpdateEnum;
            this.importButton.Click += this.importButton_Click;
            this.configReplace.Text = My.Resources.ReplaceConfig;
            this.configReplace.Click += this.configReplace_Click;
            this.migrateAll.Text = My.Resources.MigrateAll;
            this.migrateAll.Click += this.migrateAll_Click;
            this._saveUltraButton.Text = My.Resources.Title_Save;
            this._saveUltraButton.Click += this.SaveUltraButtonClick;
            this._closeUltraButton.Text = My.Resources.Close;
            this._closeUltraButton.Click += this.CloseUltraButtonClick;
            foreach (UltraButton button in new UltraButton[] { this.newButton, this.importButton, this.configReplace, this.migrateAll, this._saveUltraButton, this._closeUltraButton })
                button.Width = 130;
            buttonPanel.Dock = DockStyle.Bottom;
            buttonPanel.Height = 35;
            buttonPanel.FlowDirection = FlowDirection.RightToLeft;
            buttonPanel.Controls.AddRange(new Control[] { this._closeUltraButton, this._saveUltraButton, this.migrateAll, this.configReplace, this.importButton, this.newButton });
            // 
            // ConfigurationForm
            // 
            this.ConfigurationForm_Fill_Panel.Dock = DockStyle.Fill;
            this.ConfigurationForm_Fill_Panel.ClientArea.Controls.AddRange(new Control[] { this._tabUltraPanel, this._captionPanel, this.ultraPanel1, this._enumUltraPanel, this._edpexportPanel });
            this.ClientSize = new Size(1000, 650);
            this.Controls.Add(this.ConfigurationForm_Fill_Panel);
            this.Controls.Add(this._categoryUltraTree);
            this.Controls.Add(buttonPanel);
            this.Text = My.Resources.EDGEConfiguration;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ResumeLayout(false);
        }
    }
}
