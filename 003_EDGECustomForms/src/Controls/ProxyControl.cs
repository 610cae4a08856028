/*
 * Builds a labelled editor for one field of a section described by an EDGE Format and binds it to
 * data rows. The work happens in UpdateContolTypeDisplay, which most property setters call when
 * their value changes. It reads the field's column definition, picks an editor (combo, combo
 * editor, check box or radio panel, date/time editor or text editor), puts it in _controlPanel and
 * creates a ControlRowBinder for it. UpdateLayout then arranges the label and editor in the table.
 * Section, field, widths, Alerts and EditableDropdown are plain properties that do not trigger a
 * rebuild, so they must be set before a rebuilding property such as ProxyControlType or
 * EdgeFormat. DisplayRow, DisplayRows and Reset then act through the main binder, the optional
 * remark binder and any extra binders added by key.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDP;
using EDGE.Extra.Controls;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;

namespace EDGE.CustomForms.Controls
{
    public partial class ProxyControl : UserControl
    {
        /// <summary>
        /// Create a proxy control at run time.  Display a row with this control rather than displaying the data's normal control.
        /// </summary>
        public ProxyControl()
        {
            // InitializeComponent creates the panels and label, so it must run before any property
            // setter, because UpdateContolTypeDisplay uses _controlPanel and _label.
            InitializeComponent();
            // TagData starts empty so callers can add entries without a null check.
            TagData = new  Dictionary<string, string>();
        }

        #region Public Properties

        /// <summary>
        /// Determines the way the control sizes are calculated for the Label and Control
        /// </summary>
        public SizeMethod ProxySizeMethod
        {
            get { return _sizeMethod; }
            set
            {
                // Setting the same value skips the rebuild; any change recreates the editor and
                // its binder, discarding the old editor.
                if (value != _sizeMethod)
                {
                    _sizeMethod = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// The size in pixels to use when sizing.
        /// </summary>
        public int ProxyFixedWidth
        {
            get { return _fixedWidth; }
            // Only stored; it takes effect at the next UpdateLayout, which runs after a rebuild or
            // a font change.
            set { _fixedWidth = value; }
        }

       
        /// <summary>
        /// Determines the type of control to create.
        /// </summary>
        public ControlType ProxyControlType
        {
            get { return _proxyControlType; }
            set
            {
                if (_proxyControlType != value)
                {
                    _proxyControlType = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// Amount of Space to place between the text box and the control
        /// </summary>
        public int ProxyControlSpacing
        {
            get { return _controlSpacing; }
            // Only stored; it is read by UpdateLayout in the Auto and FixedMinLabel size methods.
            set { _controlSpacing = value; }
        }


        /// <summary>
        /// Width of the comment text box
        /// </summary>
        public int? ProxyCommentTextboxWidth { get; set; }

        /// <summary>
        /// Width of text box (null = rest of cell)
        /// </summary>
        public int? ProxyDefaultTextboxWidth { get; set; }

        /// <summary>
        /// Field name for default binder
        /// </summary>
        public string ProxySectionField { get; set; }

        /// <summary>
        /// Section name for default binder
        /// </summary>
        public string ProxySectionName { get; set; }

  

        /// <summary>
        /// Text for the label in place of the caption from EdgeFormat.Config. When the field is
        /// found, null or empty falls back to the caption; in the placeholder branches only null
        /// does.
        /// </summary>
        public string ProxyLabelOverride
        {
            get { return _proxyLabelOverride; }
            set
            {
                if (_proxyLabelOverride != value)
                {
                    // Any exception thrown by the rebuild is discarded, and the new value stays
                    // set.
                    try
                    {
                        
 
                            _proxyLabelOverride = value;
                            UpdateContolTypeDisplay();
                        
                        
                    }
                    catch (Exception)
                    {
                    
                    }
                }
            }
        }

        /// <summary>
        /// Determines the layout to use for the label and control. Labels to the Left of the control or Labels above the control
        /// </summary>
        public Layout ProxyLayout
        {
            get { return _layout; }
            set
            {
                if (_layout != value)
                {
                    _layout = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// The Edge format to use for helper properities (GetColumnCaption for the label and Lookup tables in controls
        /// </summary>
        public Format EdgeFormat
        {
            get
            {
                // In the designer, the shared design-time format is returned, so a value assigned
                // here does not change what the designer shows.
                if (DesignMode)
                {
                    return GetDesignTimeFormat();
                }

                return _edgeFormat;
            }
            set
            {
                // The comparison is by reference, so assigning the same Format object again does
                // not rebuild.
                if (!ReferenceEquals(_edgeFormat, value))
                {
                    _edgeFormat = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// True to have the radio or checkboxes text above the control.
        /// </summary>
        public bool RadioCheckTextAbove
        {
            get { return _radioCheckTextAbove; }
            set
            {
                if (_radioCheckTextAbove != value)
                {
                    _radioCheckTextAbove = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// True if RadioButton or CheckBox is supposed to display the text.
        /// </summary>
        public bool RadioCheckDisplayText
        {
            get { return _radioCheckDisplayText; }
            set
            {
                if (_radioCheckDisplayText != value)
                {
                    _radioCheckDisplayText = value;
                    UpdateContolTypeDisplay();
                }
            }
        }

        /// <summary>
        /// When true, text editors are made multiline, take the panel height minus 2 and anchor to
        /// the bottom as well.
        /// </summary>
        public bool ProxyMultiLineTextBox
        {
            get { return _multiLineTextBox; }
            set
            {
                if (_multiLineTextBox != value)
                {
                    _multiLineTextBox = value;
                    UpdateContolTypeDisplay();
                }
            }
        }


        /// <summary>
        /// The ControlRowBinder that is created as default (binds the control to the section/Field value)
        /// </summary>
        public ControlRowBinder ProxyControlRowBinder
        {
            get { return _controlRowBinder; }
        }

        /// <summary>
        /// The Proxy control that is within this proxy control. If one is not present it returns the control panel itself.
        /// </summary>
        public Control ProxyFormControl
        {
            get
            {
                // With a remark box present, Controls[0] is still the main editor, because the
                // remark editor is added after it.
                if (_controlPanel.Controls.Count > 0)
                {
                    return _controlPanel.Controls[0];
                }
                return _controlPanel;
            }
        }

        /// <summary>
        /// Items for the drop-down or radio list, used in place of the column's lookup; a non-empty
        /// list also turns TextBoxDropDown into a drop-down.
        /// </summary>
        public List<string> ProxyListOverride
        {
            get { return _proxyListOverride; }
            set
            {
                // Rebuilds on every assignment, even of the same list; changing the list's
                // contents afterwards does not rebuild.
                _proxyListOverride = value;
                UpdateContolTypeDisplay();
            }
        }

        /// <summary>
        /// Separator for a checked multi-select list. It is only read during a rebuild, so set it
        /// before ProxyListOverride. A non-empty separator with a non-empty list selects the
        /// checked UltraComboEditor.
        /// </summary>
        public string ProxyListOverrideSeperator { get; set; }

        /// <summary>
        /// If True the flow for radiobuttons and checkboxes is going to be left to right. Right to Left if False
        /// </summary>
        public bool ToggleButtonLeftToRightFlow
        {
            get { return _toggleButtonLeftToRightFlow; }
            // Only read when check boxes or radio buttons are created, so a change needs a rebuild
            // to show.
            set { _toggleButtonLeftToRightFlow = value; }
        }

        /// <summary>
        /// Gets the Row being displayed by this control.
        /// </summary>
        public DataRow DisplayedRow
        {
            get
            {
                // Null until a rebuild has found the field and created a binder.
                if (_controlRowBinder != null)
                {
                    return _controlRowBinder.GetRow();
                }
                return null;
            }
        }

        /// <summary>
        /// Toggle read only or not.
        /// </summary>
        public bool ReadOnly
        {
            // Only _controlPanel is disabled, so the label keeps its enabled look; setting false
            // enables the panel again.
            get { return !_controlPanel.Enabled; }
            set { _controlPanel.Enabled = value == false; }
        }

        /// <summary>
        /// Determines if the Drop down is editable.
        /// </summary>
        public bool EditableDropdown { get; set; }

        /// <summary>
        /// Raised through ControlRowBinderNoRowPresentForDataEntry when the main binder or any
        /// extra binder raises NoRowPresentForDataEntry; handlers receive that binder by ref and a
        /// value string.
        /// </summary>
        public event IControlRowBinder.NoRowPresentForDataEntryEventHandler NoRowPresent;

        /// <summary>
        /// Determines if there is an active alert for the data.
        /// </summary>
        public bool Alerts { get; set; }

        /// <summary>
        /// Provides a dictionary that allows developers to pass additional information about the data in this control to the developers own code. Initialized to a new Dictionary object in the
        /// constructor of this class. Uses string, string for the key/value pairs. there are no restrictions
        /// </summary>
        public Dictionary<string, string> TagData { get; set; }

        #endregion

        #region Private Variables

        /// <summary>
        /// Default Control Type to create when painting this control.
        /// </summary>
        private ControlType _proxyControlType = ControlType.TextBoxDropDown;

        /// <summary>
        /// Added, together with a fixed 5 pixels, to the measured label width in the Auto and
        /// FixedMinLabel size methods.
        /// </summary>
        private int _controlSpacing = 5;
        /// <summary>
        /// Defaults to SizeMethod.Auto, the first enum member.
        /// </summary>
        private SizeMethod _sizeMethod;
        /// <summary>
        /// Used as the label width, the control width or the minimum label width, depending on
        /// _sizeMethod.
        /// </summary>
        private int _fixedWidth = 40;
        /// <summary>
        /// Binder for the main editor; replaced on each rebuild that finds the field.
        /// </summary>
        private ControlRowBinder _controlRowBinder;
        /// <summary>
        /// Binder for the remark text box; set to null on each rebuild and assigned only when
        /// ProxyCommentTextboxWidth has a value.
        /// </summary>
        private ControlRowBinder _remarkControlRowBinder;
        /// <summary>
        /// Additional binders on the editor already built, keyed by the caller's key; rebuilds do
        /// not clear this dictionary.
        /// </summary>
        private Dictionary<string, ControlRowBinder> _extraControlRowBinders = new Dictionary<string, ControlRowBinder>();
        private Format _edgeFormat;
        /// <summary>
        /// Defaults to SideBySide, the first member of Layout.
        /// </summary>
        private Layout _layout;
        private bool _radioCheckTextAbove;
        private bool _radioCheckDisplayText = true;
        private bool _toggleButtonLeftToRightFlow = true;
        private bool _multiLineTextBox;
        /// <summary>
        /// Static, so one design-time format is loaded and shared by every ProxyControl in the
        /// process.
        /// </summary>
        private static Format DesignTimeFormat;
        /// <summary>
        /// The lookup's RowFilter as it was before any foreign filtering, captured on the first
        /// drop-down.
        /// </summary>
        private string _originalFilter;
        private string _proxyLabelOverride;
        /// <summary>
        /// Starts empty so the Count checks in UpdateContolTypeDisplay work before any override is
        /// set.
        /// </summary>
        private List<string> _proxyListOverride = new List<string>();

        #endregion

        #region Public Methods

        /// <summary>
        /// Update the control painting
        /// </summary>
        private void UpdateContolTypeDisplay()
        {
            // Layout stays suspended while the old editor is removed and the new one added, and
            // resumes after UpdateLayout.
            _controlPanel.SuspendLayout();
            // Removes the previous editor and remark box from the panel; the binder fields are
            // replaced or cleared below.
            _controlPanel.Controls.Clear();
            // The bound path needs the section, the field and an EddColumn for it. Otherwise the
            // branches below show a placeholder editor with sample text and no binder.
            if (EdgeFormat != null && EdgeFormat.Edd.Tables.Contains(ProxySectionName)
                && EdgeFormat.Edd.Tables[ProxySectionName].Columns.Contains(ProxySectionField)
                && EdgeFormat.Edd.Tables[ProxySectionName].Columns[ProxySectionField] is EddColumn)
            {
                if (_controlRowBinder != null)
                {
                    // The old binder is unsubscribed before a new one is assigned, so it stops
                    // forwarding to NoRowPresent.
                    _controlRowBinder.NoRowPresentForDataEntry -= ControlRowBinderNoRowPresentForDataEntry;
                }
                var eddFormat = EdgeFormat.Edd;
                if (!string.IsNullOrEmpty(ProxyLabelOverride))
                {
                    _label.Text = ProxyLabelOverride;
                }
                else
                {
                    _label.Text = EdgeFormat.Config.GetColumnCaption(ProxySectionName, ProxySectionField);
                }
                // A drop-down is used for DropDown, or for TextBoxDropDown when the column has a
                // lookup or enumeration or an override list is given. TextBoxDropDown without any
                // of these falls through to the text editor branch. For example, TextBoxDropDown
                // on a field with an Enumeration gives an UltraComboEditor.
                if (ProxyControlType == ControlType.DropDown
                    || (ProxyControlType == ControlType.TextBoxDropDown && (LookupPresent(eddFormat, ProxySectionName, ProxySectionField) || (ProxyListOverride != null && ProxyListOverride.Count > 0))))
                {
                    // Enumerations and checked multi-select override lists use UltraComboEditor
                    // with ControlRowBinderDropDown; table lookups and plain override lists use
                    // UltraCombo with the generic binder.
                    if (GetLookupType(eddFormat, ProxySectionName, ProxySectionField) == LookupType.Enum
                        || (ProxyListOverride != null && ProxyListOverride.Count > 0 && !string.IsNullOrEmpty(ProxyListOverrideSeperator)))
                    {
                        UltraComboEditor ued = CreateUltraComboEditor();
                        // Tag holds the Alerts value at build time; a later change to Alerts needs
                        // a rebuild to reach the editor.
                        ued.Tag = Alerts;
                        // Multi-select: items come from ProxyListOverride, the editor value is the
                        // checked items joined by the separator, and both the editor and its list
                        // take the panel's full width.
                        if (ProxyListOverride != null && ProxyListOverride.Count > 0 && !string.IsNullOrEmpty(ProxyListOverrideSeperator))
                        {
                            ued.DataSource = ProxyListOverride;
                            ued.CheckedListSettings.CheckBoxStyle = Infragistics.Win.CheckStyle.CheckBox;
                            ued.CheckedListSettings.ListSeparator = ProxyListOverrideSeperator;
                            ued.CheckedListSettings.EditorValueSource = Infragistics.Win.EditorWithComboValueSource.CheckedItems;
                            ued.Width = _controlPanel.Width;
                            ued.DropDownListWidth = _controlPanel.Width;
                            ued.AutoSize = true;
                        }
                        _controlPanel.Controls.Add(ued);
                        // The editor is added to the panel before the binder is made, so
                        // ProxyFormControl returns it.
                        _controlRowBinder = new ControlRowBinderDropDown(ref ued, ref eddFormat, ProxySectionName, ProxySectionField);
                    }
                    else
                    {
                        UltraCombo ued = CreateUltraCombo();
                        Control control = ued;
                        control.Tag = Alerts;
                        // Column headers are hidden and all columns resize to fit the combo.
                        ued.DisplayLayout.Bands[0].ColHeadersVisible = false;
                        ued.Width = _controlPanel.Width;
                        ued.DropDownWidth = 0;
                        ued.DataSource = ProxyListOverride;
                        ued.DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
                        // EditableDropdown is only read here, so it must be set before the
                        // rebuild. DropDown allows typed text, while DropDownList limits the value
                        // to list items.
                        if (EditableDropdown)
                        {
                            ued.DropDownStyle = UltraComboStyle.DropDown;
                        }
                        else
                        {
                            ued.DropDownStyle = UltraComboStyle.DropDownList;
                        }
                        _controlPanel.Controls.Add(ued);
                        _controlRowBinder = new ControlRowBinder(ref control, ref eddFormat, ProxySectionName, ProxySectionField);
                        // Hooks the foreign-key filter for this field when the configuration
                        // defines one.
                        AddDropDownFoeignCheck(ued);
                    }
                }
                else if (ProxyControlType == ControlType.CheckBox)
                {
                    // An empty flow panel is kept when the column has no Enumeration, so the panel
                    // and its binder still exist.
                    FlowLayoutPanel flp = new FlowLayoutPanel();
                    EddColumn column = EdgeFormat.Edd.Tables[ProxySectionName].Columns[ProxySectionField] as EddColumn;
                    if (column.Enumeration != null)
                    {
                        // ToList gives a fresh list, so the in-place reverse in CreateCheckBoxes
                        // changes no shared data.
                        flp = CreateCheckBoxes(_label.Text, column.Enumeration.Cast<string>().ToList());
                    }
                    _controlPanel.Controls.Add(flp);
                    Control c = flp;
                    // The binder is given the flow panel that holds the check boxes.
                    _controlRowBinder = new ControlRowBinderCheckBoxPanel(ref c, ref eddFormat, ProxySectionName, ProxySectionField);
                }
                else if (ProxyControlType == ControlType.Radio)
                {
                    FlowLayoutPanel flp = new FlowLayoutPanel();
                    // Radio items come from the override list first, then the column's Lookup,
                    // then its Enumeration; with none of these the panel is empty.
                    if (ProxyListOverride != null && ProxyListOverride.Count > 0)
                    {
                        flp = CreateRadioButtons(_label.Text, ProxyListOverride);
                    }
                    else
                    {
                        var eddColumn = (EddColumn)EdgeFormat.Edd.Tables[ProxySectionName].Columns[ProxySectionField];
                        if (eddColumn.Lookup != null)
                        {
                            flp = CreateRadioButtons(_label.Text, eddColumn.Lookup.Cast<string>().ToList());
                        }
                        else if (eddColumn.Enumeration != null)
                        {
                            flp = CreateRadioButtons(_label.Text, eddColumn.Enumeration.Cast<string>().ToList());
                        }
                    }
                    _controlPanel.Controls.Add(flp);
                    Control c = flp;
                    _controlRowBinder = new ControlRowBinderRadioPanel(ref c, ref eddFormat, ProxySectionName, ProxySectionField);
                }
                else if (ProxyControlType == ControlType.DateTime || ProxyControlType == ControlType.Date || ProxyControlType == ControlType.Time)
                {
                    // Time gives a TimeControl; Date and DateTime give an UltraDateTimeEditor with
                    // different masks.
                    Control ude = CreateUltraDateTime(ProxyControlType);
                    _controlPanel.Controls.Add(ude);
                    _controlRowBinder = new ControlRowBinder(ref ude, ref eddFormat, ProxySectionName, ProxySectionField);
                }
                else if (ProxyControlType != ControlType.Label)
                {
                    // Label creates no editor. Every other type, including TextBox, IntegerTextBox
                    // and TextBoxDropDown without a lookup, gets a text editor whose key handlers
                    // apply the IntegerTextBox filtering.
                    Control ute = CreateUltraTextEditor();
                    ute.Tag = Alerts;
                    _controlPanel.Controls.Add(ute);
                    _controlRowBinder = new ControlRowBinder(ref ute, ref eddFormat, ProxySectionName, ProxySectionField);
                }

                // Also reached for Label, where _controlRowBinder still holds the binder from an
                // earlier rebuild, if any.
                if (_controlRowBinder != null)
                {
                    _controlRowBinder.NoRowPresentForDataEntry += ControlRowBinderNoRowPresentForDataEntry;
                }
                // Cleared on every rebuild so a remark binder from an earlier layout is not kept.
                _remarkControlRowBinder = null;
                if (ProxyCommentTextboxWidth.HasValue)
                {
                    if (ProxyCommentTextboxWidth.HasValue)
                    {
                        if (_controlPanel.Controls.Count > 0)
                        {
                            // The main editor fills the space to the left of the remark box, which
                            // is docked right and sized to ProxyCommentTextboxWidth.
                            _controlPanel.Controls[0].Dock = DockStyle.Fill;
                            Control ute = CreateUltraTextEditor();
                            ute.Dock = DockStyle.Right;
                            _controlPanel.Controls.Add(ute);
                            // The "remark" field gets its own binder, which DisplayRows and Reset
                            // also use. _controlRowBinder stays the binder for the main editor in
                            // Controls[0].
                            _remarkControlRowBinder = new ControlRowBinder(ref ute, ref eddFormat, ProxySectionName, "remark");
                        }
                    }
                }
            }
            else if (ProxyControlType == ControlType.DropDown)
            {
                // Placeholder branches are reached when EdgeFormat is null or lacks the section or
                // field. They create no binder, so DisplayRows does nothing unless an earlier
                // rebuild left one.
                if (ProxyLabelOverride != null)
                {
                    _label.Text = ProxyLabelOverride;
                }
                else
                {
                    _label.Text = "DropDown Test";
                }
                UltraComboEditor ued = CreateUltraComboEditor();
                ued.Items.AddRange(new[] {new Infragistics.Win.ValueListItem("Test1"), new Infragistics.Win.ValueListItem("Test1")});
                _controlPanel.Controls.Add(ued);
            }
            else if (ProxyControlType == ControlType.CheckBox)
            {
                string label = "CheckBox Test";
                if (ProxyLabelOverride != null)
                {
                    label = ProxyLabelOverride;
                }
                // CreateCheckBoxes sets _label.Text to the label as a side effect.
                CreateCheckBoxes(label, new List<string> {"Test1", "Test2"});
            }
            else if (ProxyControlType == ControlType.Radio)
            {
                string label = "Radio Test";
                if (ProxyLabelOverride != null)
                {
                    label = ProxyLabelOverride;
                }
                // CreateRadioButtons likewise sets _label.Text to the label.
                CreateRadioButtons(label, new List<string> {"Test1", "Test2"});
            }
            else if (ProxyControlType == ControlType.DateTime)
            {
                if (ProxyLabelOverride != null)
                {
                    _label.Text = ProxyLabelOverride;
                }
                else
                {
                    _label.Text = "DateTime Test";
                }
                Control ude = CreateUltraDateTime(ControlType.DateTime);
                _controlPanel.Controls.Add(ude);
            }
            else
            {
                // Every other type, including Date, Time, Label and TextBox, shows a text editor
                // placeholder.
                if (ProxyLabelOverride != null)
                {
                    _label.Text = ProxyLabelOverride;
                }
                else
                {
                    _label.Text = "Textbox Test";
                }
                UltraTextEditor ute = CreateUltraTextEditor();
                _controlPanel.Controls.Add(ute);
            }
            // UpdateLayout runs after each rebuild so the label column is measured from the new
            // label text.
            UpdateLayout();
            _controlPanel.ResumeLayout();
        }


        #region Helper Functions

        /// <summary>
        /// True when the field's EddColumn has a Lookup or an Enumeration; false for a missing
        /// section or field, or a column that is not an EddColumn.
        /// </summary>
        private bool LookupPresent(EddFormatDefinition eddFormat, string ProxySectionName, string ProxySectionField)
        {
            bool response = false;

            if (eddFormat != null && eddFormat.Tables.Contains(ProxySectionName)
                && eddFormat.Tables[ProxySectionName].Columns.Contains(ProxySectionField))
            {
                var column = eddFormat.Tables[ProxySectionName].Columns[ProxySectionField] as EddColumn;
                if (column != null)
                {
                    response = column.Lookup != null || column.Enumeration != null;
                }
            }
            return response;
        }

        /// <summary>
        /// Lookup takes precedence over Enumeration when both are set. For example, a column with
        /// both gives Table, so UpdateContolTypeDisplay picks UltraCombo unless a checked override
        /// list applies.
        /// </summary>
        private LookupType GetLookupType(EddFormatDefinition eddFormat, string ProxySectionName, string ProxySectionField)
        {
            LookupType response = LookupType.None;


            if (eddFormat != null && eddFormat.Tables.Contains(ProxySectionName)
                && eddFormat.Tables[ProxySectionName].Columns.Contains(ProxySectionField))
            {
                var column = eddFormat.Tables[ProxySectionName].Columns[ProxySectionField] as EddColumn;
                if (column != null)
                {
                    if (column.Lookup != null)
                    {
                        response = LookupType.Table;
                    }
                    else if (column.Enumeration != null)
                    {
                        response = LookupType.Enum;
                    }
                }
            }

            return response;
        }


        /// <summary>
        /// Forwards binder notifications to NoRowPresent; with no subscribers, the notification is
        /// dropped.
        /// </summary>
        private void ControlRowBinderNoRowPresentForDataEntry(ref IControlRowBinder sender, string value)
        {
            if (NoRowPresent != null)
            {
                NoRowPresent(ref sender, value);
            }
        }

        /// <summary>
        /// A new font measures the label column again; the editor is kept.
        /// </summary>
        protected override void OnFontChanged(EventArgs e)
        {
            // The base call comes first, so Font already holds the new value when _label is
            // measured.
            base.OnFontChanged(e);
            UpdateLayout();
        }

        private void UpdateLayout()
        {
            // SideBySide puts the label in column 0 and the editor in column 1; TopBottom puts
            // them in rows 0 and 1 of a single column.
            if (ProxyLayout == Layout.SideBySide)
            {
                // The designer starts the table with two rows and two columns, so the first
                // SideBySide pass rebuilds it as one row; later passes skip this.
                if (tableLayoutPanel1.RowCount > 1)
                {
                    tableLayoutPanel1.SuspendLayout();
                    tableLayoutPanel1.ColumnCount = 2;
                    tableLayoutPanel1.RowCount = 1;

                    tableLayoutPanel1.Controls.Clear();
                    tableLayoutPanel1.Controls.Add(_labelPanel, 0, 0);
                    tableLayoutPanel1.Controls.Add(_controlPanel, 1, 0);
                    tableLayoutPanel1.ResumeLayout();
                }
                // FixedLabel gives the label ProxyFixedWidth pixels and the editor the rest (100
                // percent).
                if (ProxySizeMethod == SizeMethod.FixedLabel)
                {
                    tableLayoutPanel1.ColumnStyles[0].SizeType = SizeType.Absolute;
                    tableLayoutPanel1.ColumnStyles[0].Width = ProxyFixedWidth;
                    tableLayoutPanel1.ColumnStyles[1].SizeType = SizeType.Percent;
                    tableLayoutPanel1.ColumnStyles[1].Width = 100;
                }
                else if (ProxySizeMethod == SizeMethod.FixedControl)
                {
                    // FixedControl gives the editor ProxyFixedWidth pixels and the label the rest.
                    tableLayoutPanel1.ColumnStyles[1].SizeType = SizeType.Absolute;
                    tableLayoutPanel1.ColumnStyles[1].Width = ProxyFixedWidth;
                    tableLayoutPanel1.ColumnStyles[0].SizeType = SizeType.Percent;
                    tableLayoutPanel1.ColumnStyles[0].Width = 100;
                }
                else
                {
                    // Auto and FixedMinLabel use the label's text width plus 5 plus
                    // ProxyControlSpacing. For example, text measuring 60 pixels with spacing 5
                    // gives 70. With FixedMinLabel and ProxyFixedWidth 40, 70 stays, while text
                    // measuring 20 gives 30 and is raised to 40.
                    tableLayoutPanel1.ColumnStyles[0].SizeType = SizeType.Absolute;
                    tableLayoutPanel1.ColumnStyles[0].Width = GetControlWidth(_label) + 5 + ProxyControlSpacing;
                    if (ProxySizeMethod == SizeMethod.FixedMinLabel)
                    {
                        if (tableLayoutPanel1.ColumnStyles[0].Width < ProxyFixedWidth)
                        {
                            tableLayoutPanel1.ColumnStyles[0].Width = ProxyFixedWidth;
                        }
                    }
                    tableLayoutPanel1.ColumnStyles[1].SizeType = SizeType.Percent;
                    tableLayoutPanel1.ColumnStyles[1].Width = 100;
                }
            }
            else
            {
                // TopBottom keeps the designer's 50/50 row styles and leaves the column styles as
                // they are.
                if (tableLayoutPanel1.ColumnCount > 1)
                {
                    tableLayoutPanel1.SuspendLayout();
                    tableLayoutPanel1.ColumnCount = 1;
                    tableLayoutPanel1.RowCount = 2;

                    tableLayoutPanel1.Controls.Clear();
                    tableLayoutPanel1.Controls.Add(_labelPanel, 0, 0);
                    tableLayoutPanel1.Controls.Add(_controlPanel, 0, 1);
                    tableLayoutPanel1.ResumeLayout();
                }
            }
        }

        private void ute_ValueChanged(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// The editor sits at (1,1). Without a default width it spans the panel width minus 2 and
        /// stretches with the panel; with one, it keeps that fixed width and its default anchor.
        /// </summary>
        private UltraComboEditor CreateUltraComboEditor()
        {
            UltraComboEditor ued = new UltraComboEditor();
            ued.Location = new Point(1, 1);
            if (ProxyDefaultTextboxWidth.HasValue)
            {
                if (ProxyDefaultTextboxWidth.HasValue)
                {
                    ued.Width = (int)ProxyDefaultTextboxWidth;
                }
                else
                {
                    ued.Width = _controlPanel.Width - 2;
                    ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }
            else
            {
                ued.Width = _controlPanel.Width - 2;
                ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }
            return ued;
        }

        /// <summary>
        /// Sized by the same rule as CreateUltraComboEditor.
        /// </summary>
        private UltraCombo CreateUltraCombo()
        {
            UltraCombo ued = new UltraCombo();
            ued.Location = new Point(1, 1);
            if (ProxyDefaultTextboxWidth.HasValue)
            {
                if (ProxyDefaultTextboxWidth.HasValue)
                {
                    ued.Width = (int)ProxyDefaultTextboxWidth;
                }
                else
                {
                    ued.Width = _controlPanel.Width - 2;
                    ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }
            else
            {
                ued.Width = _controlPanel.Width - 2;
                ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }
            return ued;
        }

        /// <summary>
        /// Sized by the same rule as CreateUltraComboEditor.
        /// </summary>
        private UltraLabel CreateUltraLabel()
        {
            UltraLabel ued = new UltraLabel();
            ued.Location = new Point(1, 1);
            if (ProxyDefaultTextboxWidth.HasValue)
            {
                if (ProxyDefaultTextboxWidth.HasValue)
                {
                    ued.Width = (int)ProxyDefaultTextboxWidth;
                }
                else
                {
                    ued.Width = _controlPanel.Width - 2;
                    ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }
            else
            {
                ued.Width = _controlPanel.Width - 2;
                ued.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }
            return ued;
        }

        /// <summary>
        /// Also used for the remark box. The width is ProxyDefaultTextboxWidth if set; otherwise it
        /// is the panel width minus 2, anchored to stretch. Multiline adds the panel height minus 2
        /// and a bottom anchor.
        /// </summary>
        public UltraTextEditor CreateUltraTextEditor()
        {
            UltraTextEditor ute = new UltraTextEditor();
            ute.Location = new Point(1, 1);
            if (ProxyDefaultTextboxWidth.HasValue)
            {
                if (ProxyDefaultTextboxWidth.HasValue)
                {
                    ute.Width = (int)ProxyDefaultTextboxWidth;

                    if (ProxyMultiLineTextBox)
                    {
                        ute.Multiline = true;
                        ute.Height = _controlPanel.Height - 2;
                        ute.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
                    
                    }
                    else
                    {
                        ute.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                    }
                }
                else
                {
                    ute.Width = _controlPanel.Width - 2;
                    if (ProxyMultiLineTextBox)
                    {
                        ute.Multiline = true;
                        ute.Height = _controlPanel.Height - 2;
                        ute.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    }
                    else
                    {
                        ute.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                    }
                }
            }
            else
            {
                ute.Width = _controlPanel.Width - 2;
                if (ProxyMultiLineTextBox)
                {
                    ute.Multiline = true;
                    ute.Height = _controlPanel.Height - 2;
                    ute.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                }
                else
                {
                    ute.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }

            // A set ProxyCommentTextboxWidth overrides the width of every text editor made here,
            // including the main one before it is docked to fill.
            if (ProxyCommentTextboxWidth.HasValue)
            {
                if (ProxyCommentTextboxWidth.HasValue)
                {
                    ute.Width = (int)ProxyCommentTextboxWidth;
                }
            }
            // Each text editor shares the control's key handlers, so the IntegerTextBox filtering
            // applies to the editor that receives the typing.
            ute.KeyPress += ProxyControl_KeyPress;
            ute.KeyDown += ProxyControl_KeyDown;

            return ute;
        }

        private Control CreateUltraDateTime(ControlType dateTimeType)
        {
            Control ude;

            if (dateTimeType == ControlType.Time)
            {
                ude = new TimeControl();
            }
            else
            {
                UltraDateTimeEditor udt = new UltraDateTimeEditor();

                if (dateTimeType == ControlType.Date)
                {
                    // {date} is the editor's date mask; the DateTime mask adds hours and minutes
                    // in 24-hour form.
                    udt.MaskInput = @"{date}";
                    udt.ValueChanged += ute_ValueChanged;
                }
                else
                {
                    udt.MaskInput = @"{date} hh:mm (24hr)";
                    udt.ValueChanged += ute_ValueChanged;
                }
                ude = udt;
            }

            // Width and anchor follow the same rule as the other editors and apply to whichever
            // control was made.
            ude.Location = new Point(1, 1);
            if (ProxyDefaultTextboxWidth.HasValue)
            {
                if (ProxyDefaultTextboxWidth.HasValue)
                {
                    ude.Width = (int)ProxyDefaultTextboxWidth;
                }
                else
                {
                    ude.Width = _controlPanel.Width - 2;
                    ude.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }
            else
            {
                ude.Width = _controlPanel.Width - 2;
                ude.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }
            return ude;
        }

        /// <summary>
        /// Create Radio buttons for the radioButtons provided
        /// </summary>
        private FlowLayoutPanel CreateRadioButtons(string labelText, List<string> radioButtons)
        {
            FlowLayoutPanel flp = new FlowLayoutPanel();

            if (ToggleButtonLeftToRightFlow == false)
            {
                flp.FlowDirection = FlowDirection.RightToLeft;
                // A copy is reversed, so the caller's list, ProxyListOverride included, keeps its
                // order. With right-to-left flow the first item added sits at the
                // right. For example, A,B,C is reversed to C,B,A and laid out as A B C aligned to
                // the right.
                radioButtons = new List<string>(radioButtons);
                radioButtons.Reverse();
            }
            flp.Dock = DockStyle.Fill;
            // Sets the row label as a side effect.
            _label.Text = labelText;
            foreach (var s in radioButtons)
            {
                RadioButton ute = new RadioButton();
                ute.Font = Font;
                // Tag keeps the item string even when Text is blanked below.
                ute.Tag = ute.Text = s;
                // With the text above and shown, each button grows by 10 pixels, its text and
                // glyph sit at the bottom centre, and the row label gets 18 pixels of top padding
                // to line up with them.
                if (RadioCheckTextAbove)
                {
                    if (RadioCheckDisplayText)
                    {
                        ute.Height += 10;
                        ute.TextAlign = ContentAlignment.BottomCenter;
                        ute.CheckAlign = ContentAlignment.BottomCenter;
                        _label.Padding = new Padding(0, 18, 0, 0);
                    }
                    else
                    {
                        ute.TextAlign = ContentAlignment.MiddleCenter;
                        ute.CheckAlign = ContentAlignment.MiddleCenter;
                    }

                    // Width is measured from the item text before it may be cleared: text width
                    // plus 0 when the text is above, plus 20 when it is beside the glyph.
                    UpdateControlWidth(ute, 0);
                }
                else
                {
                    UpdateControlWidth(ute, 20);
                }
                // Text is cleared after sizing, so buttons with hidden text keep the width of
                // their text.
                if (!RadioCheckDisplayText)
                {
                    ute.Text = string.Empty;
                }
                flp.Controls.Add(ute);
            }

            return flp;
        }

        private FlowLayoutPanel CreateCheckBoxes(string labelText, List<string> checkBoxes)
        {
            _label.Text = labelText;
            FlowLayoutPanel flp = new FlowLayoutPanel();


            if (ToggleButtonLeftToRightFlow == false)
            {
                flp.FlowDirection = FlowDirection.RightToLeft;
                // The list passed in is reversed in place; both callers pass freshly built lists.
                checkBoxes.Reverse();
            }
            flp.Dock = DockStyle.Fill;
            foreach (var s in checkBoxes)
            {
                CheckBox ute = new CheckBox();
                ute.Font = Font;
                ute.Tag = ute.Text = s;
                // Sizing, alignment and text handling match CreateRadioButtons.
                if (RadioCheckTextAbove)
                {
                    if (RadioCheckDisplayText)
                    {
                        ute.Height += 10;
                        ute.TextAlign = ContentAlignment.BottomCenter;
                        ute.CheckAlign = ContentAlignment.BottomCenter;
                        _label.Padding = new Padding(0, 18, 0, 0);
                    }
                    else
                    {
                        ute.TextAlign = ContentAlignment.MiddleCenter;
                        ute.CheckAlign = ContentAlignment.MiddleCenter;
                    }

                    UpdateControlWidth(ute, 0);
                }
                else
                {
                    UpdateControlWidth(ute, 20);
                }
                if (!RadioCheckDisplayText)
                {
                    ute.Text = string.Empty;
                }
                flp.Controls.Add(ute);
            }

            return flp;
        }

        /// <summary>
        /// Update the control width by using the Control's CreateGraphics MeasureString functionality
        /// </summary>
        private void UpdateControlWidth(Control control, int controlWidth = 20)
        {
            // Example: text measuring 48 pixels with the default 20 gives a width of 68.
            control.Width = GetControlWidth(control) + controlWidth;

        }

        /// <summary>
        /// Get the Control Width for the control provided.
        /// </summary>
        private int GetControlWidth(Control control)
        {
            // MeasureString returns a float that the cast truncates; for example, 59.7 becomes 59.
            return (int)control.CreateGraphics().MeasureString(control.Text, control.Font).Width;
        }

        #endregion

        #endregion

        public void DisplayRow(DataRow row)
        {
            // Wraps the single row in an array for DisplayRows.
            DisplayRows(new[] {row});
        }

        public void DisplayRows(DataRow[] rows)
        {
            // Nothing happens until a rebuild has created a main binder.
            if (_controlRowBinder != null)
            {
                // Extra binders are cleared first, because they share the editor and would
                // otherwise keep an earlier row; DisplayExtraRows fills them again.
                foreach (var key in _extraControlRowBinders.Values)
                {
                    key.ClearRow();
                }
                // Each binder is enabled before it displays rows.
                _controlRowBinder.Enabled = true;
                _controlRowBinder.DisplayRows(ref rows);
                if (_remarkControlRowBinder != null)
                {
                    _remarkControlRowBinder.Enabled = true;
                    _remarkControlRowBinder.DisplayRows(ref rows);
                }
            }
        }

        /// <summary>
        /// Adds a binder, stored under key, that binds sectionName/fieldName to the editor already
        /// built, so call it after the rebuild. A key already present makes Dictionary.Add throw; a
        /// section or field missing from the format is ignored.
        /// </summary>
        public void AddExtraBinder(string key, string sectionName, string fieldName)
        {
            if (EdgeFormat != null && EdgeFormat.Edd.Tables.Contains(sectionName)
                && EdgeFormat.Edd.Tables[sectionName].Columns.Contains(fieldName))
            {
                var eddFormat = EdgeFormat.Edd;
                // The DropDown binder needs an UltraComboEditor; an UltraCombo falls to the
                // generic binder in the last branch.
                if (ProxyControlType == ControlType.DropDown && _controlPanel.Controls[0] is UltraComboEditor)
                {
                    UltraComboEditor ued = _controlPanel.Controls[0] as UltraComboEditor;
                    _extraControlRowBinders.Add(key, new ControlRowBinderDropDown(ref ued, ref eddFormat, sectionName, fieldName));
                }
                else if (ProxyControlType == ControlType.CheckBox)
                {
                    // Check box and radio binders get _controlPanel itself, not the flow panel
                    // inside it.
                    Control c = _controlPanel;
                    _extraControlRowBinders.Add(key, new ControlRowBinderCheckBoxPanel(ref c, ref eddFormat, sectionName, fieldName));
                }
                else if (ProxyControlType == ControlType.Radio)
                {
                    Control c = _controlPanel;
                    _extraControlRowBinders.Add(key, new ControlRowBinderRadioPanel(ref c, ref eddFormat, sectionName, fieldName));
                }
                else if (ProxyControlType == ControlType.DateTime)
                {
                    Control c = _controlPanel.Controls[0] as Control;
                    _extraControlRowBinders.Add(key, new ControlRowBinder(ref c, ref eddFormat, sectionName, fieldName));
                }
                else
                {
                    Control c = _controlPanel.Controls[0];
                    _extraControlRowBinders.Add(key, new ControlRowBinder(ref c, ref eddFormat, sectionName, fieldName));
                }
                // Extra binders forward NoRowPresentForDataEntry through the same handler as the
                // main binder.
                _extraControlRowBinders[key].NoRowPresentForDataEntry += ControlRowBinderNoRowPresentForDataEntry;
            }
        }

        public void RemoveExtraBinder(string key)
        {
            // Unknown keys are ignored; the handler is detached before the binder is removed.
            if (_extraControlRowBinders.ContainsKey(key))
            {
                _extraControlRowBinders[key].NoRowPresentForDataEntry -= ControlRowBinderNoRowPresentForDataEntry;
                _extraControlRowBinders.Remove(key);
            }
        }

        public void DisplayExtraRows(string key, DataRow[] rows)
        {
            // Unknown keys are ignored.
            if (_extraControlRowBinders.ContainsKey(key))
            {
                _extraControlRowBinders[key].Enabled = true;
                _extraControlRowBinders[key].DisplayRows(ref rows);
            }
        }

        public void Reset()
        {
            // Extra binders are cleared first, then every binder is reset: main, then remark, then
            // extras.
            foreach (var key in _extraControlRowBinders.Values)
            {
                key.ClearRow();
            }
            if (_controlRowBinder != null)
            {
                _controlRowBinder.Reset();
            }
            if (_remarkControlRowBinder != null)
            {
                _remarkControlRowBinder.Reset();
            }
            foreach (var key in _extraControlRowBinders.Values)
            {
                key.Reset();
            }
        }


        private Format GetDesignTimeFormat()
        {
            // Loaded once. A failed load leaves it null, so the next call tries again. Parent is
            // taken from the control that made the first successful load.
            if (DesignTimeFormat == null)
            {
                try
                {
                    DesignTimeFormat = new Format(@"D:\Syrera\Hg\EDGE\EDGE\Formats\EDGE_SPM\EDGE.xsd", @"EDGE", Parent, @"D:\Syrera\Hg\EDGE\EDGE\Formats\EDGE_SPM\EDGE.rvf");
                }
                catch (Exception)
                {
                    DesignTimeFormat = null;
                }
            }
            return DesignTimeFormat;
        }

        #region Static Functions

        /// <summary>
        /// Depth-first search that does not look inside a ProxyControl. For example, a form holding
        /// ProxyControl A and a GroupBox containing ProxyControl B returns [A, B], in Controls
        /// order.
        /// </summary>
        public static List<ProxyControl> GetProxyControls(Control control)
        {
            List<ProxyControl> response = new List<ProxyControl>();
            foreach (Control c in control.Controls)
            {
                if (c is ProxyControl)
                {
                    response.Add(c as ProxyControl);
                }
                else if (c.Controls.Count > 0)
                {
                    response.AddRange(GetProxyControls(c));
                }
            }

            return response;
        }

        /// <summary>
        /// Chooses the editor UpdateContolTypeDisplay builds. Label builds none, and IntegerTextBox
        /// is a text editor with key filtering.
        /// </summary>
        public enum ControlType
        {
            /// <summary>
            /// Display a text box for data entry
            /// </summary>
            TextBox,

            /// <summary>
            /// Display a drop down for data entry.
            /// </summary>
            DropDown,

            /// <summary>
            /// Display a radio check box group for data entry
            /// </summary>
            CheckBox,

            /// <summary>
            /// Display a Radio button Group for data entry
            /// </summary>
            Radio,

            /// <summary>
            /// Display a DateTime with time
            /// </summary>
            DateTime,

            /// <summary>
            /// Display a DateTime without time
            /// </summary>
            Date,

            /// <summary>
            /// Display a DateTime editor with only Time
            /// </summary>
            Time,

            /// <summary>
            /// Display a drop down with all the options in a text box for editing
            /// </summary>
            TextBoxDropDown,

            /// <summary>
            /// Intercept the key presses and only allow for entry of integers
            /// </summary>
            IntegerTextBox,

            /// <summary>
            /// Just paint the label on the page as a means of seperating sections.
            /// </summary>
            Label
        }

        /// <summary>
        /// Read by UpdateLayout only for the SideBySide layout.
        /// </summary>
        public enum SizeMethod
        {
            /// <summary>
            /// Size the label to its text and then use the rest for the control
            /// </summary>
            Auto,

            /// <summary>
            /// Have a fixed size for the label and then use the rest for the control
            /// </summary>
            FixedLabel,

            /// <summary>
            /// Have a fixed size for the control and then have the label use all the remaining space.
            /// </summary>
            FixedControl,

            /// <summary>
            /// Size the label to its text but no smaller than the fixed size, and then use the rest for the control.
            /// </summary>
            FixedMinLabel
        }

        /// <summary>
        /// SideBySide is the default; UpdateLayout rebuilds the table when the layout changes.
        /// </summary>
        public enum Layout
        {
            SideBySide,
            TopBottom
        }

        /// <summary>
        /// Result of GetLookupType: Table when a Lookup exists, Enum when only an Enumeration
        /// exists, None otherwise.
        /// </summary>
        private enum LookupType
        {
            Enum,
            Table,
            None
        }

        #endregion

        private void AddDropDownFoeignCheck(Control control)
        {
            // Both the foreign and related filter names must be non-empty for filtering. Only an
            // UltraCombo gets the BeforeDropDown hook, and each call overwrites the stored names.
            object fk = EdgeFormat.Config.GetForeignFilter(ProxySectionName, ProxySectionField);
            object rfk = EdgeFormat.Config.GetRelatedFilter(ProxySectionName, ProxySectionField);

            if (fk != null
                && !string.IsNullOrEmpty(fk.ToString())
                && rfk != null
                && !string.IsNullOrEmpty(rfk.ToString()))
            {
                _foeignFilter = fk.ToString();
                _relatedFilter = rfk.ToString();
                if (control is UltraCombo)
                {
                    (control as UltraCombo).BeforeDropDown += ControlBeforeDropDown;
                }
            }
        }

        private void ControlBeforeDropDown(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Before the list opens, the lookup's RowFilter is rebuilt from the captured original
            // plus an equality on the related column, using the current row's value in the foreign
            // column. For example, original active = 1, related site and foreign value A'B give
            // active = 1 and site = 'A''B'. Single quotes are doubled for the filter expression,
            // and a null or empty foreign value leaves only the original.
            if (!string.IsNullOrEmpty(_foeignFilter))
            {
                // Add Filter to Data
                EddLookup data = (_controlRowBinder.EddColumn.Lookup.DropDown as SyreRa.EDP.Forms.EddDropDown).DropDown.DataSource as EddLookup;
                if (data != null)
                {
                    // Captured once, so repeated drop-downs do not stack conditions on top of
                    // earlier ones.
                    if (_originalFilter == null)
                    {
                        _originalFilter = data.RowFilter;
                    }
                    string rbLinkFilter = string.Empty;
                    if (_controlRowBinder.GetRow().IsNull(_foeignFilter) == false)
                    {
                        rbLinkFilter = _controlRowBinder.GetRow()[_foeignFilter].ToString();
                    }
                    if (!string.IsNullOrEmpty(rbLinkFilter))
                    {
                        rbLinkFilter = string.Format("and {0} = '{1}'", _relatedFilter, rbLinkFilter.Replace("'", "''"));
                    }
                    data.RowFilter = string.Format("{0} {1}", _originalFilter, rbLinkFilter).Trim();
                }

            }
        }

        /// <summary>
        /// Stays empty until AddDropDownFoeignCheck finds both filters; while it is empty, the
        /// drop-down handler does nothing.
        /// </summary>
        private string _foeignFilter = string.Empty;
        private string _relatedFilter = string.Empty;

        /// <summary>
        /// Attached to the control and to every text editor it creates. With IntegerTextBox,
        /// digits, control characters such as Backspace and one '.' get through; any other
        /// character is marked handled and not entered.
        /// </summary>
        private void ProxyControl_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar)
                && !char.IsDigit(e.KeyChar)
                && e.KeyChar != '.'
                && ProxyControlType == ControlType.IntegerTextBox)
            {
                e.Handled = true;
            }


            // only allow one decimal point
            if (e.KeyChar == '.'
                && (sender as UltraTextEditor).Text.IndexOf('.') > -1
                && ProxyControlType == ControlType.IntegerTextBox)
            {
                // For example, with the text 12.5, a further '.' is blocked.
                e.Handled = true;
            }
        }

        /// <summary>
        /// Ctrl+V is suppressed for IntegerTextBox so pasted text cannot get past the key filter.
        /// </summary>
        private void ProxyControl_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyData == (Keys.V | Keys.Control)
                && ProxyControlType == ControlType.IntegerTextBox)
            {
                e.SuppressKeyPress = true;
            }
        }
    }
}
