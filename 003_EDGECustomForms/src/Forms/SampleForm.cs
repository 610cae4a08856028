/*
 * Shows one sample record at a time from the format's field-sample and SPM tables, limited to the
 * locations selected in the shared location chooser, and lets the user page through, create, copy,
 * delete, save and print them. Every UpdateForm overload does the same steps: it rebuilds the list
 * through GetLocFilteredSampleRows, picks the current SampleRow into _sampleRow, resets the page
 * control and then fills the data section, the general proxy controls and both signature controls
 * through UpdateForSample. Only field rows are editable; SPM rows are shown disabled.
 * Handler_AfterFormatOpened stores the format, and SetupForm runs once, on the first format or tab
 * event that finds the form visible. Font size, column layout and signature settings are kept as
 * per-user options in the IFormOptions store that SetupForm creates for the format.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using SyreRa.EDGE;
using EDGE.CustomForms.Helpers;
using EDGE.CustomForms.Models;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Extra.Helpers;
using Main = SyreRa.EDGE.Forms.Main;
using EDGEPrintDocument = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument;
using ProxyControl = EDGE.CustomForms.Controls.ProxyControl;

namespace EDGE.CustomForms.Forms
{
	/// <summary>
	/// The Handler_ methods, Form, GetToolTip and the printing and counter members satisfy the tab
	/// interfaces listed here; everything else is private to the form.
	/// </summary>
	public class SampleForm : System.Windows.Forms.Form, SyreRa.EDGE.Forms.ITabForm, SyreRa.EDGE.Forms.ITab, SyreRa.EDGE.Forms.ITabFormDataStatus, SyreRa.EDGE.IFormSnapshot
	{
		#region Members

		// Option
		private const string OPTION_KEY_FONT = "font_size";

		// Tables
		private const string SECTION_KEY_TASK = "task";
		/// <summary>
		/// Key under which the user's column layout string for the sample data section is stored;
		/// the setup, refresh and layout-reset paths all read or write it.
		/// </summary>
		private const string SECTION_KEY_SAMPLE = "sample";
		private const string SECTION_KEY_GENERAL_FACILITY = "general_facility";
		private const string SECTION_KEY_GENERAL_SAMPLE = "general_sample";
		private const string SECTION_KEY_GENERAL_TASK = "general_task";
		/// <summary>
		/// Option keys handed to SignatureOptions, which stores each signature panel's visibility
		/// and name under them.
		/// </summary>
		private const string SIGNATURE_1_KEY = "signature_1";
		private const string SIGNATURE_2_KEY = "signature_2";
		/// <summary>
		/// Table names inside the format's EDD dataset; rows read from TABLE_SPM_SAMPLE are flagged
		/// SPM and shown read-only, while TABLE_FIELD_SAMPLE rows are the editable samples.
		/// </summary>
		private const string TABLE_TASK = "Task_v1";
		private const string TABLE_FACILITY = "Facility_ReadOnly";
		private const string TABLE_FIELD_SAMPLE = "FieldSample_v1";
		private const string TABLE_LOCATION = "Location_v1";
		private const string TABLE_SPM_SAMPLE = "SampleSPM_v1";

		//Columns
		private const string COLUMN_SYS_SAMPLE_CODE = "sys_sample_code";
		private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";

		private const string COLUMN_RANK = "rank";
		private const string COLUMN_TASK = "task_code";
		/// <summary>
		/// SPM rows carry their task in scheduled_task_code, field rows in task_code, so
		/// UpdateGeneralSection picks the column by the row's SPM flag.
		/// </summary>
		private const string COLUMN_SPM_TASK = "scheduled_task_code";
		private const string COLUMN_SAMPLE_DATE = "sample_date";
		private const string COLUMN_WEATHER_CONDITION = "weather_condition_1";
		private const string COLUMN_START_DATE = "sample_start_date";
		private const string COLUMN_SAMPLER = "Sampler";
		/// <summary>
		/// Locations are sorted by this column when GetLocationDataView builds the view, and that
		/// order sets the order of samples in the page list.
		/// </summary>
		private const string COLUMN_LOCATION_SORT = "rank";

		/// <summary>
		/// A typed null lets calls such as UpdateForm(NULL_DATA_ROW) bind to the DataRow overload,
		/// since a bare null would be ambiguous between the DataRow and string overloads.
		/// </summary>
		private const System.Data.DataRow NULL_DATA_ROW = null;
		
		/// <summary>
		/// Fallback font size used when no usable stored option exists.
		/// </summary>
		private const int FONTSIZE = 10;

		// Objects
		private SyreRa.EDGE.Format _edgeFormat;
		/// <summary>
		/// The record now on screen, or null when the list is empty; copy, delete, new and the
		/// layout or font refreshes read it to act on or restore the current record.
		/// </summary>
		private SampleRow _sampleRow;

		/// <summary>
		/// True only while this tab is the selected one; the location handlers skip their reload
		/// while it is false.
		/// </summary>
		private bool tabSelected;
		/// <summary>
		/// Stays true until SetupForm has run once, so setup happens on the first event that finds
		/// the form visible and never again.
		/// </summary>
		private bool _firstLoad = true;

		/// <summary>
		/// Static, so it is shared by all SampleForm instances; SetupForm replaces it with a store
		/// for the opened format.
		/// </summary>
		private static EDGE.CustomForms.Model.IFormOptions _sampleFormOptions;
		private SignatureOptions _signatureOptions;

		/// <summary>
		/// Font size.
		/// </summary>
		public int FontSize
		{
			// Parses the stored option each time it is read; a missing or non-numeric value gives
			// 10, so "12" returns 12 and "abc" returns 10.
			get
			{
				var option = SampleFormOptions.GetUserOption(OPTION_KEY_FONT);
				int fontSizeValue = 0;
				if (!String.IsNullOrEmpty(option) && Int32.TryParse(option, out fontSizeValue))
				{
					return fontSizeValue;
				}
				return FONTSIZE;
			}
			set
			{
				// Saved as text, which the getter parses back; FontSize++ therefore reads, adds
				// one and stores in a single statement.
				SampleFormOptions.SetUserOption(OPTION_KEY_FONT, value.ToString());
			}
		}

		// Properties
		private EDGE.CustomForms.Model.IFormOptions SampleFormOptions
		{
			// Created lazily from the form type alone, so reads before SetupForm still work;
			// SetupForm later swaps in a store for the specific format.
			get
			{
				if (_sampleFormOptions == null)
					_sampleFormOptions = new EDGE.CustomForms.Model.FormOptions(this.GetType());
				return _sampleFormOptions;
			}
			set { _sampleFormOptions = value; }
		}

		private SignatureOptions SignatureOptions
		{
			get
			{
				// Built over whatever options store is current; SetupForm rebuilds it right after
				// replacing the store so both use the same settings.
				if (_signatureOptions == null)
					_signatureOptions = new SignatureOptions(SampleFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);
				return _signatureOptions;
			}
			set { _signatureOptions = value; }
		}

		#endregion

		#region Constructor
		public SampleForm()
		{
			InitializeComponent();
		}
		#endregion

		#region ITabForm Members

		#region EdpEdgeTab
		public void Handler_BeforeEddOpen(object sender, EventArgsEdd e)
		{
			// The typed local picks the DataRow overload; with a null row that overload shows the
			// first record of the freshly loaded list.
			DataRow nullRow = null;
			UpdateForm(nullRow);
		}
		#endregion

		#region EdpForm Unused
		public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
		{
		}
		#endregion

		#region IEdpFormatTab Members

		public void Handler_AfterEddClosed(object sender, EventArgsEdd e)
		{
		}

		public void Handler_AfterEddOpen(object sender, EventArgsEdd e)
		{ 
			// Enabled is one of the conditions GetLocFilteredSampleRows and the location handlers
			// check, so it is set before the reload.
			this.Enabled = true;
			UpdateForm();
		}

		public void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
		{
			// The format is kept even when setup is deferred, because Handler_AfterTabSelected
			// runs SetupForm later with this stored value.
			_edgeFormat = e.Format;
			if (_firstLoad && this.Visible)
			{
				SetupForm(e.Format);
				_firstLoad = false;
			}
		}

		public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e)
		{
			// Reloads only for the selected, enabled tab, so hidden tabs do not rebuild their list
			// on each filter change.
			if (tabSelected && this.Enabled)
			{
				UpdateForm();
			}
		}

		public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser)
		{
			if (tabSelected && this.Enabled)
			{
				UpdateForm();
			}
		}

		public void Handler_AfterTabSelected(object sender, SyreRa.EDGE.Forms.ITabForm selectedTab)
		{
			// Covers the case where the format opened while the form was not yet visible; the
			// format saved earlier is used.
			if (_firstLoad && this.Visible)
			{
				SetupForm(_edgeFormat);
				_firstLoad = false;
			}

			// Selecting this tab reloads from the first record; selecting another tab only clears
			// the flag and leaves the form as it is.
			if (selectedTab.Equals(this))
			{
				tabSelected = true;
				UpdateForm();
			}
			else
			{
				if (tabSelected)
				{
					tabSelected = false;
				}
			}
		}

		public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e)
		{
		}
		#endregion
		#endregion

		#region Methods

		#region Events

		#region UltraToolbars
		private void UltraToolbarsManager1ToolClick(object sender, ToolClickEventArgs e)
		{
			// Keys are lower-cased before the switch, so the designer key "New" matches the case
			// "new".
			string keyLower = e.Tool.Key.ToLower();
			switch (keyLower)
			{
				#region Window Settings
				case "max_restore":
					Main.GetInstance().MaximizeRestore();
					break;
				#endregion

				#region Hide/Export

				case "save":
					Main.GetInstance().SaveExistingEdd();
					break;

				case "new":
					CreateNewRecord();
					break;
				
				case "delete":
					Delete();
					break;

				case "print":
					Print();
					break;

				#endregion

				#region Display
				case "default_layout":
					// The current row is remembered, the form is emptied, the stored layout is
					// removed and the section rebuilt, then UpdateForm(DataRow) finds the same row
					// again by reference so the user stays on that sample.
					if (DialogResult.Yes == MessageBox.Show("Are You Sure", "Reset form layout", MessageBoxButtons.YesNo))
					{
						// Save Record
						DataRow sampleRecord = (_sampleRow != null) ? _sampleRow.Row : null;

						// Reset Form
						UpdateForm(NULL_DATA_ROW);

						// The stored sample layout is removed, so the sample section shows its default columns.
						SampleFormOptions.SetUserOption(SECTION_KEY_SAMPLE, null);
						RefreshDataSections(SECTION_KEY_SAMPLE, _sampleDataSectionControlAutoSize);

						// Restore Record
						UpdateForm(sampleRecord);
					}
					break;
				case "font_size_increase":
					// The property both reads and persists, so the new size is stored before
					// RefreshFonts applies it.
					FontSize++;
					RefreshFonts(FontSize);
					break;
				case "font_size_decrease":
					// The decrease stops at 1, so this path never stores a size below 1; the
					// refresh runs either way.
					if (FontSize > 1)
						FontSize--;
					RefreshFonts(FontSize);
					break;
				case "setup_sample":
					// The chooser saves a new layout only when the user presses OK, but the
					// section is rebuilt and the record restored in both cases.
					DisplayColumnChooser(SECTION_KEY_SAMPLE, TABLE_FIELD_SAMPLE, new List<string>());

					// Save Record
					DataRow rSample = (_sampleRow != null) ? _sampleRow.Row : null;

					// Reset Form
					UpdateForm(NULL_DATA_ROW);

					// Refresh
					RefreshDataSections(SECTION_KEY_SAMPLE, _sampleDataSectionControlAutoSize);

					// Restore Record
					UpdateForm(rSample);
					break;
				default:
					string toolKey = e.Tool.Key.ToLower();
					// Signature tools are matched by key prefix; panel keys end in 1 or 2, and any
					// key other than the first is treated as panel 2.
					if (toolKey.StartsWith("signature_panel_"))
					{
						if (e.Tool is StateButtonTool)
						{
							StateButtonTool tool = (StateButtonTool)e.Tool;
							if (toolKey.Equals("signature_panel_1"))
							{
								// One chained assignment sets the panel's visibility and the
								// stored option from the state button's checked value.
								SignatureOptions.Signature1Visable = _signature1UltraExpandableGroupBox.Visible = tool.Checked;
							}
							else
							{
								SignatureOptions.Signature2Visable = _signature2UltraExpandableGroupBox.Visible = tool.Checked;
							}
						}
					}
					else if (toolKey.StartsWith("signature_name"))
					{
						if (e.Tool is TextBoxTool)
						{
							TextBoxTool tool = (TextBoxTool)e.Tool;
							if (toolKey.Equals("signature_name_1"))
							{
								// The typed name becomes the group box caption and is stored as
								// the signature name.
								_signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name = keyLower = tool.Text;
							}
							else
							{
								_signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name = keyLower = tool.Text;
							}
						}
					}
					break;
				#endregion
			}
		}

		private void _ultraToolbarsManager_BeforeToolbarListDropdown(object sender, BeforeToolbarListDropdownEventArgs e)
		{
			// Every toolbar list dropdown is cancelled, so users never see that menu.
			e.Cancel = true;
		}
		#endregion

		/// <summary>
		/// Shows the first record of the reloaded list on page 1, or an empty disabled form when
		/// the list is empty.
		/// </summary>
		private void UpdateForm()
		{
			// Load Spm and Field
			List<SampleRow> rowList = GetLocFilteredSampleRows();

			// Get first
			_sampleRow = rowList.FirstOrDefault();

			// Setup Page Navigation Control
			UpdatePageControl(rowList.Count, 1);

			// Update Form
			UpdateForSample(_sampleRow);
		}

		/// <summary>
		/// Takes a zero-based index; an index at or past the end falls back to 0, so with 3 rows a
		/// request for index 5 shows the first row on page 1.
		/// </summary>
		private void UpdateForm(int sampleIndex)
		{
			// Load Spm and Field
			List<SampleRow> rowList = GetLocFilteredSampleRows();

			// Find Current
			if ((rowList.Count > 0) && (sampleIndex < rowList.Count))
			{
				_sampleRow = rowList.ElementAtOrDefault(sampleIndex);
			}
			else
			{ 
				sampleIndex = 0;
				_sampleRow = rowList.FirstOrDefault();
			}

			// Setup Page Navigation Control
			UpdatePageControl(rowList.Count, sampleIndex + 1);

			// Update Form
			UpdateForSample(_sampleRow);

		}

		/// <summary>
		/// Matches by row reference; a row missing from the filtered list is still shown, wrapped
		/// with its SPM flag taken from its table name, and IndexOf's -1 is raised to 0 so the page
		/// shows as 1. A row found at position 2 shows as page 3.
		/// </summary>
		private void UpdateForm(DataRow sampleRow)
		{
			// Index
			int index = 0;

			// Load Spm and Field
			List<SampleRow> rowList = GetLocFilteredSampleRows();

			// Find Current
			if (sampleRow != null)
			{
				// Setup
				_sampleRow = rowList.FirstOrDefault(x => x.Row == sampleRow) ?? new SampleRow(sampleRow, sampleRow.Table.TableName == TABLE_SPM_SAMPLE);

				// Index
				index = Math.Max(0, rowList.IndexOf(_sampleRow));
			}
			else
			{
				// Get FIrst
				_sampleRow = rowList.FirstOrDefault();
			}

			// Setup Page Navigation Control
			UpdatePageControl(rowList.Count, index + 1);

			// Update Form
			UpdateForSample(_sampleRow);
		}

		/// <summary>
		/// Looks the record up by comparing each row's sys_sample_code cell with the given string;
		/// an empty code or empty list shows the first row instead.
		/// </summary>
		private void UpdateForm(string sys_sample_code)
		{
			// Index
			int index = 0;

			// Load Spm and Field
			List<SampleRow> rowList = GetLocFilteredSampleRows();

			// Find Current
			if ((rowList.Count > 0) && (!string.IsNullOrEmpty(sys_sample_code)))
			{
				// Setup
				_sampleRow = rowList.FirstOrDefault(x => x.Row[COLUMN_SYS_SAMPLE_CODE].Equals(sys_sample_code));

				// Index
				index = rowList.IndexOf(_sampleRow);
			}
			else
			{
				// Get FIrst
				_sampleRow = rowList.FirstOrDefault();
			}

			// Setup Page Navigation Control
			UpdatePageControl(rowList.Count, index + 1);

			// Update Form
			UpdateForSample(_sampleRow);
		}

		/// <summary>
		/// Update the page navigation.
		/// </summary>
		/// <param name="total"></param>
		/// <param name="selectedPage"></param>
		private void UpdatePageControl(int total, int selectedPage)
		{
			// Setup Page Navigation Control
			_pageNavigationControl.PageTotal = total;
			// Reset takes the one-based page number, and the navigation is shown only when there
			// is more than one record to page through.
			_pageNavigationControl.Reset(selectedPage);
			_pageNavigationControl.Visible = total > 1;
		}

		/// <summary>
		/// Update the UI for a given row
		/// </summary>
		/// <param name="sampleRow"></param>
		private void UpdateForSample(SampleRow sampleRow)
		{ 
			// Setup
			DataRow dr = (sampleRow != null) ? sampleRow.Row : null;
			// Editing is enabled only for a field row; no row or an SPM row disables the data
			// section, the buttons and both signature controls.
			bool enable = ((dr != null) && (!sampleRow.SPM));

			// Update Samples
			_sampleDataSectionControlAutoSize.UpdateForRecord(dr);
			_sampleDataSectionControlAutoSize.Enabled = enable;

			// Update General
			UpdateGeneralSection(sampleRow);

			// Buttons
			_deleteUltraButton.Enabled = _saveUltraButton.Enabled = _copyUltraButton.Enabled = 
				ucSignature1.Enabled = ucSignature2.Enabled = enable;

			// Signatures
			if (SignatureOptions.Signature1Visable && ucSignature1.Enabled)
				ucSignature1.RefreshSig();
			// A signature is refreshed only when its panel is set visible and the control was just
			// enabled; both controls are then bound to the same row, or to null.
			if (SignatureOptions.Signature2Visable && ucSignature2.Enabled)
				ucSignature2.RefreshSig();
			ucSignature1.DataRow = ucSignature2.DataRow = dr;
		}
		
		private void UpdateGeneralSection(SampleRow sampleRow)
		{
			// Setup
			DataRow dr = (sampleRow != null) ? sampleRow.Row : null;
			bool enable = ((dr != null) && (!sampleRow.SPM));

			// Update
			if (dr != null)
			{
				// Weather and start date come only from field rows; for SPM rows they are cleared
				// rather than left showing the previous sample.
				if (!sampleRow.SPM)
				{
					_sampleWeatherProxyControl.DisplayRow(dr);
					_sampleStartDateProxyControl.DisplayRow(dr);
				}
				else
				{
					_sampleWeatherProxyControl.Reset();
					_sampleStartDateProxyControl.Reset();
				}
				_sampleSamplerProxyControl.DisplayRow(dr);
	
				// Get Task
				string task_code = (sampleRow.SPM) ? dr[COLUMN_SPM_TASK].ToString() : dr[COLUMN_TASK].ToString();
				// The task controls are cleared first, so a missing or unmatched task code leaves
				// them empty instead of showing the previous record's task.
				_taskCodeProxyControl.Reset();
				_taskContactProxyControl.Reset();
				_taskDescProxyControl.Reset();
				if (!string.IsNullOrEmpty(task_code))
				{
					// Check v. task
					DataRow[] tmp = dr.Table.DataSet.Tables[TABLE_TASK].Select(string.Format("{0} = '{1}'", COLUMN_TASK, task_code.Replace("'", "''")));
					// Only the first matching task row is displayed.
					if (tmp.Length > 0)
					{ 
						_taskCodeProxyControl.DisplayRow(tmp[0]);
						_taskContactProxyControl.DisplayRow(tmp[0]);
						_taskDescProxyControl.DisplayRow(tmp[0]);
					
					}
				}
			}
			else
			{ 
				// Update
				_sampleWeatherProxyControl.Reset();
				_sampleStartDateProxyControl.Reset();
				_sampleSamplerProxyControl.Reset();
				_taskCodeProxyControl.Reset();
				_taskContactProxyControl.Reset();
				_taskDescProxyControl.Reset();
			}

			// Eneable
			_sampleWeatherProxyControl.Enabled = _sampleStartDateProxyControl.Enabled = _sampleSamplerProxyControl.Enabled = enable;
			// The task fields stay read-only in every case, whatever the enable flag is.
			_taskCodeProxyControl.ReadOnly = _taskContactProxyControl.ReadOnly = _taskDescProxyControl.ReadOnly= true; 
		}

		private void PageNavigationControlPageChange(object sender, EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs e)
		{
			// The navigation reports one-based pages; UpdateForm(int) takes a zero-based index.
			UpdateForm(e.PageNumber - 1);
		}

		#region Setup
		
		/// <summary>
		/// The options store must be replaced first, because the title, general, data and signature
		/// steps all read FontSize or stored layouts from it; the final UpdateForm loads the
		/// records into the finished layout.
		/// </summary>
		private void SetupForm(SyreRa.EDGE.Format format)
		{
			// Options
			SampleFormOptions = new EDGE.CustomForms.Model.FormOptions(this.GetType(), format.FormatName);
			SignatureOptions = new SignatureOptions(SampleFormOptions, SIGNATURE_1_KEY, SIGNATURE_2_KEY);

			// Title Panel
			SetupTitlePanel(format);

			// General Section
			SetupGeneralSection(format);

			// Toolbar
			_ultraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			_sampleDataSectionControlAutoSize.ReadOnlyColumns = new List<string>();
		 
			// Data
			SetupDataSections(format, SECTION_KEY_SAMPLE, TABLE_FIELD_SAMPLE, _sampleDataSectionControlAutoSize);

			// Signatures
			SetupSignature(format);

			// Update
			UpdateForm();
		}

		/// <summary>
		/// The title font is 1.4 times the font size, truncated to an integer, so size 10 gives 14
		/// and size 11 gives 15.
		/// </summary>
		private void SetupTitlePanel(Format format)
		{
			// Logo
			EDGE.CustomForms.Helpers.Forms.SetupLogoPictureBox(format, _logoPictureBox);

			// Button Panel
			_buttonFlowLayoutPanel.Font = new System.Drawing.Font(_buttonFlowLayoutPanel.Font.Name, FontSize);

			// Title
			if (format.Config != null)
				_titleLabel.Text = format.Config.GetTabCaption(this.Name);

			// Title panel
			int titleSize = (int)(FontSize * 1.4);
			_titleLabel.Font = new System.Drawing.Font(_generalGroupBox.Font.Name, titleSize);
		}

		/// <summary>
		/// Measures one throwaway ProxyControl for the current font, briefly adds it to the general
		/// panel so the size read back reflects the panel's font, removes it, and then gives every
		/// ProxyControl child that same size and the format.
		/// </summary>
		private void SetupGeneralSection(Format format)
		{
			// Size Group Box
			_generalGroupBox.Font = new Font(_generalGroupBox.Font.Name, FontSize);

			// Calculate universal control size
			ProxyControl control = new ProxyControl();
			Size childControlSize = EDGE.CustomForms.Controls.DataSectionControlAutoSize.CalculateControlSize(control.Font);
			control.AutoScaleMode = AutoScaleMode.None; // This is needed, because this is a user control
			control.Width = childControlSize.Width;
			control.Height = childControlSize.Height;
			control.AutoScaleMode = AutoScaleMode.Font; // This is needed, because this is a user control
			_generalFlowLayoutPanel.Controls.Add(control);
			childControlSize = control.Size;
			_generalFlowLayoutPanel.Controls.Remove(control);

			// Set control sizes
			foreach (ProxyControl child in _generalFlowLayoutPanel.Controls.OfType<ProxyControl>())
			{
				child.AutoScaleMode = AutoScaleMode.None; // This is needed, because this is a user control
				child.EdgeFormat = format;
				child.Width = childControlSize.Width;
				child.Height = childControlSize.Height;
				child.AutoScaleMode = AutoScaleMode.Font; // This is needed, because this is a user control
			}
		}

		/// <summary>
		/// The tools are looked up by the designer keys; the panel's checked state and visibility
		/// both come from the stored signature options.
		/// </summary>
		private void SetupSignature(Format format)
		{
			// Setup Options
			StateButtonTool tool1 = _ultraToolbarsManager.Tools["signature_panel_1"] as StateButtonTool;
			StateButtonTool tool2 = _ultraToolbarsManager.Tools["signature_panel_2"] as StateButtonTool;
			tool1.Checked = _signature1UltraExpandableGroupBox.Visible = SignatureOptions.Signature1Visable;
			tool2.Checked = _signature2UltraExpandableGroupBox.Visible = SignatureOptions.Signature2Visable;

			// Setup Signature
			ucSignature1.RefreshSig();
			ucSignature2.RefreshSig();
			
			// Setup Names
			TextBoxTool nameTool1 = _ultraToolbarsManager.Tools["signature_name_1"] as TextBoxTool;
			TextBoxTool nameTool2 = _ultraToolbarsManager.Tools["signature_name_2"] as TextBoxTool;
			nameTool1.Text = _signature1UltraExpandableGroupBox.Text = SignatureOptions.Signature1Name;
			// The signature controls get the option keys as their SignatureName, while the group
			// boxes and text tools show the stored display names.
			ucSignature1.SignatureName = SignatureOptions.Signature1Key;
			nameTool2.Text = _signature2UltraExpandableGroupBox.Text = SignatureOptions.Signature2Name;
			ucSignature2.SignatureName = SignatureOptions.Signature2Key;

			// Sequential
			ucSignature1.EDGEFormat = ucSignature2.EDGEFormat = format;

			// Font
			_signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
			// The second group box takes its font name from the first group box.
			_signature2UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, FontSize);
		}

		/// <summary>
		/// Reads the stored layout string for the section key and passes it to
		/// SetupDataSectionControl; the optional no-row handler is attached, followed by
		/// SetupControl(false), only when a handler is given.
		/// </summary>
		private void SetupDataSections(SyreRa.EDGE.Format format, string sectionSettingsKey, string eddSectionName, EDGE.CustomForms.Controls.DataSectionControlAutoSize dataSectionControl, SyreRa.EDGE.IControlRowBinder.NoRowPresentForDataEntryEventHandler noRowEventHandler = null)
		{
			// Setup Sample
			string displayOrder = SampleFormOptions.GetUserOption(sectionSettingsKey);
			dataSectionControl.Font = new Font(dataSectionControl.Font.Name, FontSize);
			EDGE.CustomForms.Controls.DataSectionControlAutoSize.SetupDataSectionControl(dataSectionControl, format, eddSectionName, displayOrder);

			if (noRowEventHandler != null)
			{
				dataSectionControl.NoRowEventHandler = noRowEventHandler;
				dataSectionControl.SetupControl(false);
			}
		}

		/// <summary>
		/// Re-applies whatever layout is stored now, so it follows changes made by the column
		/// chooser or the layout reset.
		/// </summary>
		private void RefreshDataSections(string sectionSettingsKey, EDGE.CustomForms.Controls.DataSectionControlAutoSize dataSectionControl)
		{
			string displayOrder = SampleFormOptions.GetUserOption(sectionSettingsKey);
			EDGE.CustomForms.Controls.DataSectionControlAutoSize.RefreshDataSectionControl(dataSectionControl, displayOrder);
		}

		#endregion

		/// <summary>
		/// Display Column Chooser Form
		/// </summary>
		private void DisplayColumnChooser(string key, string eddTableName, List<string> columnsToHide)
		{
			#region Check if valid
			// Runs only when both the option key and the table name are non-empty.
			if (!string.IsNullOrEmpty(key))
			{
				if (!string.IsNullOrEmpty(eddTableName))
				{
					#region Get data section

					string displayOrder = SampleFormOptions.GetUserOption(key);
					DataSection dataSection = null;
					// If the stored layout cannot be parsed or names a table not in the EDD, the
					// chooser starts from the given table with its name as display name.
					if (!DataSection.Parse(displayOrder, out dataSection) || !_edgeFormat.Edd.Tables.Contains(dataSection.SectionName))
					{
						dataSection = new DataSection()
						{
							SectionName = eddTableName,
							DisplayName = eddTableName,
						};
					}

					#endregion

					DataSectionForm sectionChooser = new DataSectionForm(_edgeFormat, dataSection, columnsToHide, false);
					sectionChooser.DisableRemoveButton = true;
					// Only OK saves; the section's ToString text is the same format
					// DataSection.Parse reads back on the next call.
					if (System.Windows.Forms.DialogResult.OK == sectionChooser.ShowDialog())
					{
						// Grab data
						DataSection newDataSection = sectionChooser.Section;

						// Save user option
						SampleFormOptions.SetUserOption(key, newDataSection.ToString());
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Applies the size to every font holder, then recomputes the proxy sizes, rebuilds the
		/// data section and re-shows the current record so the layout matches the new font.
		/// </summary>
		private void RefreshFonts(int fontSize)
		{
			
			// Button Panel
			_buttonFlowLayoutPanel.Font = new System.Drawing.Font(_generalGroupBox.Font.Name, fontSize);

			// Title panel
			_titleLabel.Font = new Font(_generalGroupBox.Font.Name, (int)(fontSize * 1.4));

			// Resize General Group Box
			_generalGroupBox.Font = new Font(_generalGroupBox.Font.Name, fontSize);

			// General Section
			_sampleDataSectionControlAutoSize.Font = new Font(_sampleDataSectionControlAutoSize.Font.Name, fontSize);

			// Signature
			_signature1UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, fontSize);
			_signature2UltraExpandableGroupBox.Font = new Font(_signature1UltraExpandableGroupBox.Font.Name, fontSize);

			// Update
			SetupGeneralSection(_edgeFormat);

			// Data
			RefreshDataSections(SECTION_KEY_SAMPLE, _sampleDataSectionControlAutoSize);

			// Form
			DataRow currrentRow = (_sampleRow != null) ? _sampleRow.Row : null;
			UpdateForm(currrentRow);
		}

		private void NewUltraButton_Click(object sender, EventArgs e)
		{
			CreateNewRecord();
		}

		/// <summary>
		/// Copy a row to a new sample, if SPM it will be ignored
		/// </summary>
		private void CopyUltraButton_Click(object sender, EventArgs e)
		{
			// Dont copy spm records
			if ((_sampleRow != null) && (!_sampleRow.SPM))
			{ 
				DataRow dr = _sampleRow.Row.Table.NewRow();
				for (int i = 0; i <  _sampleRow.Row.Table.Columns.Count; i++)
				{
					dr[i] = _sampleRow.Row[i];
				}
				_sampleRow.Row.Table.Rows.Add(dr);

				// Clear sys_sample_code
				dr[COLUMN_SYS_SAMPLE_CODE] = DBNull.Value;

				// Update
				UpdateForm(dr);
			}
		}

		/// <summary>
		/// Create a new location.
		/// </summary>
		private void NewLocationUltraButton_Click(object sender, EventArgs e)
		{
			// The list is reloaded only when the dialog reports that a location was created.
			if (EDGE.CustomForms.Helpers.Forms.CreateLocationDialog(this, _edgeFormat, TABLE_LOCATION, COLUMN_SYS_LOC_CODE,
				new Font(this.Font.Name, FontSize)))
			{
				UpdateForm();
			}
		}

		private void SaveUltraButton_Click(object sender, EventArgs e)
		{
			Main.GetInstance().SaveExistingEdd();
		}

		private void DeleteUltraButton_Click(object sender, EventArgs e)
		{
			Delete();
		}

		/// <summary>
		/// Displays or Hides general panel
		/// </summary>
		private void GeneralHideUltraButton_Click(object sender, EventArgs e)
		{
			// Toggle
			if (_generalFlowLayoutPanel.MaximumSize.Height > 0)
			{ 
				// hide
				_generalFlowLayoutPanel.MaximumSize = new Size(_sampleDataSectionControlAutoSize.Width, 0);
			}
			else
			{
				// Display
				_generalFlowLayoutPanel.MaximumSize = new Size(_sampleDataSectionControlAutoSize.Width, 1);
			}
		}
		#endregion
		#endregion

		/// <summary>
		/// Create a new sample in the EDD form.
		/// </summary>
		private void CreateNewRecord()
		{
			// new sample
			DataTable fieldSampleTable = _edgeFormat.Edd.Tables[TABLE_FIELD_SAMPLE];
			DataRow sampleRecord = null;
			DataRow locationRow = null;
			DateTime today = DateTime.Now;

			// see if previous is an spm
			if ((_sampleRow != null) && (_sampleRow.SPM))
			{ 
				// CReate from spm
				sampleRecord = SPMHelper.CreateRowFromSPM(_sampleRow.Row, _edgeFormat, TABLE_FIELD_SAMPLE, SPMHelper.ReturnSampleSPMMapping());
				if (sampleRecord != null)
				{
					// The sample date is written as text in the general "g" date-time pattern of
					// the current culture.
					sampleRecord[COLUMN_SAMPLE_DATE] = today.ToString("g");
					// The location row is looked up so the location chooser can update its data
					// status for it.
					locationRow = _edgeFormat.Edd.Tables[TABLE_LOCATION].Select(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, sampleRecord[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"))).FirstOrDefault();
				}
			}

			// if it did not work. Or was no spm to begin
			if (sampleRecord == null)
			{
				// Get data
				List<string> locationsToSearch = new List<string>();
				// The selected locations are used only when there is a selection, the form is
				// enabled and filter-by-selection is on; otherwise the list stays empty.
				if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && this.Enabled && Main.GetInstance().GetLocationChooser().FilterBySelection)
				{
					locationsToSearch = Main.GetInstance().GetLocationChooser().GetSelectedLocations().Select(x => x[COLUMN_SYS_LOC_CODE].ToString()).ToList();
				}
				DataView locationView = EDGE.CustomForms.Helpers.Forms.GetLocationDataView(_edgeFormat.Edd.Tables[TABLE_LOCATION], COLUMN_LOCATION_SORT, _edgeFormat, locationsToSearch);

				//protect against empty location table
				if (locationView.Count > 0)
				{
					// With no current record the first location in the view is used; otherwise the
					// next location after the current record's location, and a current record with
					// a null location leaves locationRow null.
					if (_sampleRow == null)
					{
						locationRow = locationView[0].Row;
					}
					else if (!_sampleRow.Row.IsNull(COLUMN_SYS_LOC_CODE))
					{
						string sysLocCode = _sampleRow.Row[COLUMN_SYS_LOC_CODE].ToString();
						locationRow = EDGE.CustomForms.Helpers.Forms.FindNextLocation(_edgeFormat, locationView, COLUMN_SYS_LOC_CODE, TABLE_FIELD_SAMPLE, sysLocCode, 0);
					}
				}

				// Check if location has task
				Task sampleTask;
				// A row is created only when CheckLocationTask succeeds; a null task stores DBNull
				// in task_code.
				if (EDGE.CustomForms.Helpers.Forms.CheckLocationTask(_edgeFormat, locationRow, out sampleTask, false))
				{
					// Create
					sampleRecord = EDGE.CustomForms.Helpers.EDDHelper.CreateEDDRow(_edgeFormat, TABLE_FIELD_SAMPLE, false);
					sampleRecord[COLUMN_SAMPLE_DATE] = today.ToString("g");
					sampleRecord[_edgeFormat.FormatInfo.GetLocationColKey()] = locationRow[_edgeFormat.FormatInfo.GetLocationColKey()];
					sampleRecord[COLUMN_TASK] = (sampleTask != null) ? (object)sampleTask.TaskCode : DBNull.Value;

					//pull values from last copy for each field that has it
					string copyFilter = String.Format("Convert({0}, 'System.String') LIKE '%{1}%'", COLUMN_SAMPLE_DATE, today.ToString("d"));
					DataRow[] prevRecords = fieldSampleTable.Select(copyFilter, COLUMN_SAMPLE_DATE);
					if (prevRecords.Length > 0)
					{
						// Only general-section fields bound to FieldSample_v1 are copied, and only
						// where the new row is still empty and the latest record has a value.
						foreach (ProxyControl field in _generalFlowLayoutPanel.Controls.OfType<ProxyControl>())
						{
							if (field.ProxySectionName.Equals(TABLE_FIELD_SAMPLE)
								&& sampleRecord.IsNull(field.ProxySectionField)
								&& !prevRecords[prevRecords.Length - 1].IsNull(field.ProxySectionField))
							{
								sampleRecord[field.ProxySectionField] = prevRecords[prevRecords.Length - 1][field.ProxySectionField];
							}
						}
					}

					// The row is added to the table only after all defaults are filled in.
					fieldSampleTable.Rows.Add(sampleRecord);
				}
			}

			// Got data?
			if (sampleRecord != null)
			{
				Main.GetInstance().GetLocationChooser().UpdateDataStatus(locationRow);
				UpdateForm(sampleRecord);
			}
		}

		/// <summary>
		/// Deletes a record
		/// </summary>
		private void Delete()
		{
			// Only field records can be deleted, and only after the user confirms; the form then
			// reloads and shows the first record.
			if ((_sampleRow != null) && (_sampleRow.Row != null) && (!_sampleRow.SPM))
			{ 
				if(System.Windows.Forms.DialogResult.Yes == MessageBox.Show(this, "Deleting sample record.", "Are you sure?",
          MessageBoxButtons.YesNo, MessageBoxIcon.Warning))
				{
					// Delete
					_sampleRow.Row.Delete();
					UpdateForm();
				}
			}
		}

	  #region GetData
	  /// <summary>
	  /// Applies the same location-chooser conditions as CreateNewRecord, but passes null instead
	  /// of an empty list when not filtering.
	  /// </summary>
	  private List<SampleRow> GetLocFilteredSampleRows()
		{
			List<string> locationsToSearch = null;
			if (Main.GetInstance().GetLocationChooser().GetSelectedLocations() != null && this.Enabled && Main.GetInstance().GetLocationChooser().FilterBySelection)
			{
				locationsToSearch = Main.GetInstance().GetLocationChooser().GetSelectedLocations().Select(x => x[COLUMN_SYS_LOC_CODE].ToString()).ToList();
			}
			return GetSampleRows(locationsToSearch);
		}

    /// <summary>
    /// Returns both spm and field sample data
    /// </summary>
	  private List<SampleRow> GetSampleRows(List<string> locationsToSearch = null)
	  {
	    // Out
	    List<SampleRow> rl = new List<SampleRow>();

	    // Note Spm
	    StringBuilder spmString = new StringBuilder();
      // for Spm search all available locations
      StringBuilder locString = new StringBuilder();

	    // A null or empty list means no location filter.
	    bool filterByLocation = (locationsToSearch != null && locationsToSearch.Count() > 0);

	    //search all locations already sampled, excluding filtered out locations
      DataView locationView = EDGE.CustomForms.Helpers.Forms.GetLocationDataView(_edgeFormat.Edd.Tables[TABLE_LOCATION],
                                                                                 COLUMN_LOCATION_SORT, _edgeFormat, locationsToSearch);
      // For each location in the view with a code, its field samples are added sorted by date, and
      // each sample's code is added to the SPM filter as an exclusion so an SPM with the same code
      // is not listed twice.
      foreach (DataRowView locRow in locationView)
	    {
	      if (!locRow.Row.IsNull(COLUMN_SYS_LOC_CODE))
	      {
          //Build Field Query
          string locationFilter = String.Format("({0} = '{1}')", COLUMN_SYS_LOC_CODE, locRow.Row[COLUMN_SYS_LOC_CODE].ToString().Replace("'", "''"));

          //For filtered searches, add location to run a query to find scheduled sample
          if (filterByLocation)
          {
            // Location clauses are joined with " or " so the SPM query can match any of the
            // filtered locations.
            if(locString.Length > 0)
              locString.Append(" or ");
            locString.Append(locationFilter);    
          }

          //Execute Field Query for each location
          foreach (DataRow dr in _edgeFormat.Edd.Tables[TABLE_FIELD_SAMPLE].Select(locationFilter, COLUMN_SAMPLE_DATE))
	        {
	          // Add Field
	          rl.Add(new SampleRow(dr, false));

	          // Remove from SPMs
	          spmString.Append(string.Format(" and ({0} <> '{1}')", COLUMN_SYS_SAMPLE_CODE, dr[COLUMN_SYS_SAMPLE_CODE].ToString().Replace("'", "''")));
	        }
	      }
	    }

	    // Spms
	    if (!filterByLocation || locString.Length > 0)
	    {
        //Run SPM Query 

        //use location string if searching filtered locations
        if(! filterByLocation)
	      {
	      string commentField = _edgeFormat.Edd.Tables[TABLE_SPM_SAMPLE].Columns[0].ColumnName;
	      // Without a location filter, SPM rows are kept when their first column is null or does
	      // not begin with the format's first comment indicator; the exclusion clauses follow with
	      // " and ".
	      spmString.Insert(0, String.Format("({0})", String.Format("(Isnull({0},'Null Column') = 'Null Column') or {0} NOT LIKE '{1}*'", commentField, _edgeFormat.Edd.CommentIndicator[0])));
	      }
        else
        {
          // With a filter, the SPM query becomes, for example, ((sys_loc_code = 'A') or
          // (sys_loc_code = 'B')) and (sys_sample_code <> 'S1').
          spmString.Insert(0, String.Format("({0})", locString.ToString()));
        }
	      // SPM rows are appended after all field rows, so field samples come first in the page
	      // order.
	      foreach (DataRow dr in _edgeFormat.Edd.Tables[TABLE_SPM_SAMPLE].Select(spmString.ToString()))
	      {
	        // Spm
	        rl.Add(new SampleRow(dr, true));
	      }
	    }

	    // Out
	    return rl;
	  }
	  #endregion

		/// <summary>
		/// Keeps the title, button, general and signature panels as wide as the data section; the
		/// button panel's minimum width is 5 pixels narrower.
		/// </summary>
		private void SampleDataSectionControlAutoSize_SizeChanged(object sender, EventArgs e)
		{
			// Resize Flowlayout
			_buttonFlowLayoutPanel.MinimumSize = new Size(_sampleDataSectionControlAutoSize.Width - 5, 0);
			_generalFlowLayoutPanel.MaximumSize = new Size(_sampleDataSectionControlAutoSize.Width, _generalFlowLayoutPanel.MaximumSize.Height);
			_signature1UltraExpandableGroupBox.Width = _sampleDataSectionControlAutoSize.Width;
			_signature2UltraExpandableGroupBox.Width = _sampleDataSectionControlAutoSize.Width; 
			_titlePanel.Width = _sampleDataSectionControlAutoSize.Width;
		}

		/// <summary>
		/// Pairs a DataRow with whether it came from the SPM table; both values are set once in the
		/// constructor, and the flag decides whether the form allows editing.
		/// </summary>
		private class SampleRow
		{
			public DataRow Row { get; private set; }

			public bool SPM { get; private set; }

			public SampleRow(DataRow dr, bool spm)
			{
				Row = dr;
				SPM = spm;
			}
		}

		#region IEdpTab Members

		public Form Form
		{
			get { return this; }
		}

		/// <summary>
		/// Returns a new ToolTip on each call.
		/// </summary>
		public System.Windows.Forms.ToolTip GetToolTip()
		{
			return new ToolTip();
		}

		#region IEdpTab - Unused

		/// <summary>
		/// For the given location, shows each of its samples in turn, hides the buttons, renders
		/// the print document into a stream tagged with tab caption, location code and sample code,
		/// and restores the buttons; the form is left on the last sample.
		/// </summary>
		public List<TagMemoryStream> GetStreamsToPrint(DataRow locationRow)
		{
			List<TagMemoryStream> fs = new List<TagMemoryStream>();
			string locationColKey = _edgeFormat.FormatInfo.GetLocationColKey();
			
			// Set DataSources
			if (locationRow == null || string.IsNullOrEmpty(locationRow[locationColKey].ToString()))
			    return fs;

		  //Update Form for specific sample row
		  var locList = new List<string> {locationRow[locationColKey].ToString()};
			List<SampleRow> sList = GetSampleRows(locList);

			foreach (SampleRow s in sList)
			{
				UpdateForm(s.Row);
				
				//build onscreen tag
				string locCode = locationRow[locationColKey].ToString();
				string locType = _edgeFormat.Config != null ? _edgeFormat.Config.GetTabCaption(this.Name) : this.Name;
				// With caption "Sample Form", location "MW-1" and sample "S1" the tag is "Sample
				// Form_MW-1_S1".
				string tag = string.Format("{0}_{1}_{2}", locType, locCode, s.Row[COLUMN_SYS_SAMPLE_CODE].ToString());

				//hide signature buttons
				ucSignature1.HideButtons(true);
				ucSignature2.HideButtons(true);
				//hide Buttons
				_buttonFlowLayoutPanel.Visible = false;

				// A null stream is skipped, so the list can hold fewer streams than samples.
				TagMemoryStream somePrintTemplate = EDGEPrintDocument.GenerateStream(_edgePrintDocument, OptionsEdge.GetInstance().EdpDefaultImageType, tag);
				if (somePrintTemplate != null)
				{
					fs.Add(somePrintTemplate);
				}

				//display buttons
				_buttonFlowLayoutPanel.Visible = true;
				//hide signature buttons
				ucSignature1.HideButtons(false);
				ucSignature2.HideButtons(false);
			}

			return fs;
		}

		/// <summary>
		/// The print document renders the main flow panel, so the buttons are hidden for the modal
		/// preview and shown again once it closes.
		/// </summary>
		public void Print()
		{
			//hide buttons
			_buttonFlowLayoutPanel.Visible = false;
			//hide signature buttons
			ucSignature1.HideButtons(true);
			ucSignature2.HideButtons(true);
      _ultraPrintPreviewDialog.ShowDialog();
			//display signature buttons
			ucSignature1.HideButtons(false);
			ucSignature2.HideButtons(false);
			//display buttons
			_buttonFlowLayoutPanel.Visible = true;
		}

		public void EvaluateErrorCounter(List<DataRow> tabRows, ref int countErrors)
		{
			// Only really needed if your tab allows error reporting on it
		}

		public void EvaluateRowCounters(List<DataRow> tabRows, ref int countSpm, ref int countSpmEdd, ref int countEddAdHoc)
		{
			// Only used if your tab shows SPM and ADHOC data
		}

		public List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow)
		{
			// Only used of your form wants to show its data
			return new List<DataRow>();
		}
		#endregion
		#endregion

		#region Windows Form Designer generated code

		/// <summary>
		/// Holds the toolbar manager and print preview dialog, which Dispose releases with the
		/// form.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager _ultraToolbarsManager;
		/// <summary>
		/// Dock areas that host the toolbar manager's toolbars on each edge of the form.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right;
		private System.Windows.Forms.Panel TemplateForm_Fill_Panel;
		private System.Windows.Forms.Panel _titlePanel;
		internal System.Windows.Forms.PictureBox _logoPictureBox;
		internal System.Windows.Forms.Label _titleLabel;
		private SyreRa.EDGE.Extra.Controls.EDGEPrintDocument _edgePrintDocument;
		private Infragistics.Win.Printing.UltraPrintPreviewDialog _ultraPrintPreviewDialog;
		private System.Windows.Forms.FlowLayoutPanel _mainFlowLayoutPanel;
		/// <summary>
		/// Shows and edits the current record's FieldSample_v1 columns in the stored layout; its
		/// size changes drive SampleDataSectionControlAutoSize_SizeChanged.
		/// </summary>
		private EDGE.CustomForms.Controls.DataSectionControlAutoSize _sampleDataSectionControlAutoSize;
		private System.Windows.Forms.FlowLayoutPanel _generalFlowLayoutPanel;
		private EDGE.CustomForms.Controls.ProxyControl _taskDescProxyControl;
		private EDGE.CustomForms.Controls.ProxyControl _taskCodeProxyControl;
		private EDGE.CustomForms.Controls.ProxyControl _taskContactProxyControl;
		private EDGE.CustomForms.Controls.ProxyControl _sampleSamplerProxyControl;
		private EDGE.CustomForms.Controls.ProxyControl _sampleWeatherProxyControl;
		private EDGE.CustomForms.Controls.ProxyControl _sampleStartDateProxyControl;
		private Infragistics.Win.Misc.UltraExpandableGroupBox _signature1UltraExpandableGroupBox;
		private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel2;
		private SyreRa.EDGE.ucSignature ucSignature1;
		private Infragistics.Win.Misc.UltraExpandableGroupBox _signature2UltraExpandableGroupBox;
		private Infragistics.Win.Misc.UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel4;
		private SyreRa.EDGE.ucSignature ucSignature2;
		private System.Windows.Forms.GroupBox _generalGroupBox;
		private System.IO.FileSystemWatcher fileSystemWatcher1;
		/// <summary>
		/// Its PageChange event feeds PageNavigationControlPageChange, and UpdatePageControl sets
		/// its total and current page.
		/// </summary>
		private EDGE.CustomForms.Controls.NavigationControl _pageNavigationControl;
		private Infragistics.Win.Misc.UltraButton _copyUltraButton;
		private Infragistics.Win.Misc.UltraButton _newUltraButton;
		private System.Windows.Forms.FlowLayoutPanel _buttonFlowLayoutPanel;
		private Infragistics.Win.Misc.UltraButton _saveUltraButton;
		private Infragistics.Win.Misc.UltraButton _newLocationUltraButton;
		private Infragistics.Win.Misc.UltraButton _deleteUltraButton;
		private Infragistics.Win.Misc.UltraButton _generalHideUltraButton;

		/// <summary>
		/// Releases the components container before the base form is disposed.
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
		/// Builds the controls and the toolbar. Each tool key appears twice: once in the toolbar or
		/// a menu, and once in the manager's Tools collection, where captions are set through
		/// SharedPropsInternal. The ToolClick switch matches these keys in lower case. Both
		/// signature group boxes start hidden until SetupSignature applies the stored visibility,
		/// and the print document renders _mainFlowLayoutPanel.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("default_layout");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Delete");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Print");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("SampleID");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("max_restore");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("Parameters");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.MAG");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Menu.Analyte");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_results");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool("lock");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("cocLabel");
			Infragistics.Win.UltraWinToolbars.ComboBoxTool comboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("currentCocSelected");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("NEW_COC");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Water_Purge_Columns");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool("WATER_LEVEL_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("VOLUMNE_PURGE_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("LOCATION_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SAMPLE_COLUMNS");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool("CLIMATE_CONDITIONS");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("Settings_Tool");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_depth_column");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("drill_settings");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool("new_section");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool10 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("setup");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool29 = new Infragistics.Win.UltraWinToolbars.ButtonTool("setup_sample");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool30 = new Infragistics.Win.UltraWinToolbars.ButtonTool("setup_task");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool31 = new Infragistics.Win.UltraWinToolbars.ButtonTool("default_layout");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool32 = new Infragistics.Win.UltraWinToolbars.ButtonTool("setup_sample");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool11 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("font_size");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool33 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool34 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_decrease");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool35 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_increase");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool36 = new Infragistics.Win.UltraWinToolbars.ButtonTool("font_size_decrease");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool12 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("signature_panel");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
			Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool1 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
			Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool2 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
			Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool3 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_1");
			Infragistics.Win.UltraWinToolbars.TextBoxTool textBoxTool4 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("signature_name_2");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_1", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("signature_panel_2", "");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool13 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("display");
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool14 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool("font_size");
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SampleForm));
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._ultraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.TemplateForm_Fill_Panel = new System.Windows.Forms.Panel();
			this._mainFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
			this._titlePanel = new System.Windows.Forms.Panel();
			this._logoPictureBox = new System.Windows.Forms.PictureBox();
			this._titleLabel = new System.Windows.Forms.Label();
			this._buttonFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
			this._newUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._copyUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._deleteUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._saveUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._newLocationUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._generalHideUltraButton = new Infragistics.Win.Misc.UltraButton();
			this._pageNavigationControl = new EDGE.CustomForms.Controls.NavigationControl();
			this._generalGroupBox = new System.Windows.Forms.GroupBox();
			this._generalFlowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
			this._taskCodeProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._taskDescProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._taskContactProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._sampleSamplerProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._sampleWeatherProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._sampleStartDateProxyControl = new EDGE.CustomForms.Controls.ProxyControl();
			this._sampleDataSectionControlAutoSize = new EDGE.CustomForms.Controls.DataSectionControlAutoSize();
			this._signature1UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
			this.ultraExpandableGroupBoxPanel2 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.ucSignature1 = new SyreRa.EDGE.ucSignature();
			this._signature2UltraExpandableGroupBox = new Infragistics.Win.Misc.UltraExpandableGroupBox();
			this.ultraExpandableGroupBoxPanel4 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.ucSignature2 = new SyreRa.EDGE.ucSignature();
			this._edgePrintDocument = new SyreRa.EDGE.Extra.Controls.EDGEPrintDocument();
			this._ultraPrintPreviewDialog = new Infragistics.Win.Printing.UltraPrintPreviewDialog(this.components);
			this.fileSystemWatcher1 = new System.IO.FileSystemWatcher();
			((System.ComponentModel.ISupportInitialize)(this._ultraToolbarsManager)).BeginInit();
			this.TemplateForm_Fill_Panel.SuspendLayout();
			this._mainFlowLayoutPanel.SuspendLayout();
			this._titlePanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).BeginInit();
			this._buttonFlowLayoutPanel.SuspendLayout();
			this._generalGroupBox.SuspendLayout();
			this._generalFlowLayoutPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).BeginInit();
			this._signature1UltraExpandableGroupBox.SuspendLayout();
			this.ultraExpandableGroupBoxPanel2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).BeginInit();
			this._signature2UltraExpandableGroupBox.SuspendLayout();
			this.ultraExpandableGroupBoxPanel4.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.fileSystemWatcher1)).BeginInit();
			this.SuspendLayout();
			// _SurfaceWaterMonitoring_Toolbars_Dock_Area_Top
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Location = new System.Drawing.Point(0, 0);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Top";
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.Size = new System.Drawing.Size(1066, 25);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top.ToolbarsManager = this._ultraToolbarsManager;
			// _ultraToolbarsManager
			this._ultraToolbarsManager.DesignerFlags = 1;
			this._ultraToolbarsManager.DockWithinContainer = this;
			this._ultraToolbarsManager.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.FloatingSize = new System.Drawing.Size(248, 48);
			buttonTool6.InstanceProps.IsFirstInGroup = true;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool1,
				buttonTool2,
				buttonTool3,
				buttonTool4,
				buttonTool5,
				buttonTool6,
				popupMenuTool1,
				popupMenuTool2,
				popupMenuTool3});
			ultraToolbar1.Text = "UltraToolbar1";
			this._ultraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
				ultraToolbar1});
			buttonTool7.SharedPropsInternal.Caption = "New";
			buttonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool8.SharedPropsInternal.Caption = "Delete";
			buttonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool9.SharedPropsInternal.Caption = "Save";
			buttonTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool10.SharedPropsInternal.Caption = "Print";
			buttonTool10.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool4.SharedPropsInternal.Caption = "Sample:";
			buttonTool11.SharedPropsInternal.Caption = "Max/Restore";
			buttonTool11.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			labelTool1.SharedPropsInternal.Caption = "Parameters:";
			labelTool1.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool5.SharedPropsInternal.Caption = "Group";
			popupMenuTool6.SharedPropsInternal.Caption = "Individual";
			buttonTool12.SharedPropsInternal.Caption = "New Reading";
			buttonTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool13.SharedPropsInternal.Caption = "Lock";
			buttonTool13.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			labelTool2.SharedPropsInternal.Caption = "Current COC:";
			labelTool2.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			comboBoxTool1.SharedPropsInternal.Caption = "ComboBoxTool1";
			buttonTool14.SharedPropsInternal.Caption = "New";
			buttonTool14.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool7.SharedPropsInternal.Caption = "Columns";
			popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool15,
				buttonTool16,
				buttonTool17,
				buttonTool18,
				buttonTool19});
			buttonTool20.SharedPropsInternal.Caption = "Water Level";
			buttonTool21.SharedPropsInternal.Caption = "Volumne & Purge";
			buttonTool22.SharedPropsInternal.Caption = "Location";
			buttonTool23.SharedPropsInternal.Caption = "Sample";
			buttonTool24.SharedPropsInternal.Caption = "Climate Conditions";
			popupMenuTool8.SharedPropsInternal.Caption = "Depth Settings";
			popupMenuTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool25});
			buttonTool26.SharedPropsInternal.Caption = "New Depth Column";
			popupMenuTool9.SharedPropsInternal.Caption = "Activity Sections";
			popupMenuTool9.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool27});
			buttonTool28.SharedPropsInternal.Caption = "New Section";
			popupMenuTool10.SharedPropsInternal.Caption = "Setup Sections";
			popupMenuTool10.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool29});
			buttonTool30.SharedPropsInternal.Caption = "Gener";
			buttonTool31.SharedPropsInternal.Caption = "Default Layout";
			buttonTool31.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			buttonTool32.SharedPropsInternal.Caption = "Sample";
			popupMenuTool11.SharedPropsInternal.Caption = "Fonts";
			popupMenuTool11.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool33,
				buttonTool34});
			buttonTool35.SharedPropsInternal.Caption = "Increase";
			buttonTool36.SharedPropsInternal.Caption = "Decrease";
			popupMenuTool12.SharedPropsInternal.Caption = "Signatures";
			popupMenuTool12.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool12.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				stateButtonTool1,
				textBoxTool1,
				stateButtonTool2,
				textBoxTool2});
			textBoxTool3.SharedPropsInternal.Caption = "Name:";
			textBoxTool4.SharedPropsInternal.Caption = "Name:";
			stateButtonTool3.SharedPropsInternal.Caption = "Signature 1";
			stateButtonTool4.SharedPropsInternal.Caption = "Signature 2";
			popupMenuTool13.SharedPropsInternal.Caption = "Display";
			popupMenuTool13.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				popupMenuTool14});
			this._ultraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				buttonTool7,
				buttonTool8,
				buttonTool9,
				buttonTool10,
				popupMenuTool4,
				buttonTool11,
				labelTool1,
				popupMenuTool5,
				popupMenuTool6,
				buttonTool12,
				buttonTool13,
				labelTool2,
				comboBoxTool1,
				buttonTool14,
				popupMenuTool7,
				buttonTool20,
				buttonTool21,
				buttonTool22,
				buttonTool23,
				buttonTool24,
				popupMenuTool8,
				buttonTool26,
				popupMenuTool9,
				buttonTool28,
				popupMenuTool10,
				buttonTool30,
				buttonTool31,
				buttonTool32,
				popupMenuTool11,
				buttonTool35,
				buttonTool36,
				popupMenuTool12,
				textBoxTool3,
				textBoxTool4,
				stateButtonTool3,
				stateButtonTool4,
				popupMenuTool13});
			this._ultraToolbarsManager.BeforeToolbarListDropdown += new Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventHandler(this._ultraToolbarsManager_BeforeToolbarListDropdown);
			this._ultraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.UltraToolbarsManager1ToolClick);
			// _SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Location = new System.Drawing.Point(0, 673);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom";
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.Size = new System.Drawing.Size(1066, 0);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom.ToolbarsManager = this._ultraToolbarsManager;
			// _SurfaceWaterMonitoring_Toolbars_Dock_Area_Left
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Location = new System.Drawing.Point(0, 25);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Left";
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.Size = new System.Drawing.Size(0, 648);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left.ToolbarsManager = this._ultraToolbarsManager;
			// _SurfaceWaterMonitoring_Toolbars_Dock_Area_Right
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText;
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Location = new System.Drawing.Point(1066, 25);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Name = "_SurfaceWaterMonitoring_Toolbars_Dock_Area_Right";
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.Size = new System.Drawing.Size(0, 648);
			this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right.ToolbarsManager = this._ultraToolbarsManager;
			// TemplateForm_Fill_Panel
			this.TemplateForm_Fill_Panel.AutoScroll = true;
			this.TemplateForm_Fill_Panel.BackColor = System.Drawing.SystemColors.ControlLightLight;
			this.TemplateForm_Fill_Panel.Controls.Add(this._mainFlowLayoutPanel);
			this.TemplateForm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default;
			this.TemplateForm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.TemplateForm_Fill_Panel.Location = new System.Drawing.Point(0, 25);
			this.TemplateForm_Fill_Panel.Name = "TemplateForm_Fill_Panel";
			this.TemplateForm_Fill_Panel.Size = new System.Drawing.Size(1066, 648);
			this.TemplateForm_Fill_Panel.TabIndex = 8;
			// _mainFlowLayoutPanel
			this._mainFlowLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this._mainFlowLayoutPanel.BackColor = System.Drawing.SystemColors.ControlLightLight;
			this._mainFlowLayoutPanel.Controls.Add(this._titlePanel);
			this._mainFlowLayoutPanel.Controls.Add(this._buttonFlowLayoutPanel);
			this._mainFlowLayoutPanel.Controls.Add(this._generalGroupBox);
			this._mainFlowLayoutPanel.Controls.Add(this._sampleDataSectionControlAutoSize);
			this._mainFlowLayoutPanel.Controls.Add(this._signature1UltraExpandableGroupBox);
			this._mainFlowLayoutPanel.Controls.Add(this._signature2UltraExpandableGroupBox);
			this._mainFlowLayoutPanel.Location = new System.Drawing.Point(0, 0);
			this._mainFlowLayoutPanel.Name = "_mainFlowLayoutPanel";
			this._mainFlowLayoutPanel.Size = new System.Drawing.Size(1046, 2000);
			this._mainFlowLayoutPanel.TabIndex = 106;
			// _titlePanel
			this._titlePanel.Controls.Add(this._logoPictureBox);
			this._titlePanel.Controls.Add(this._titleLabel);
			this._titlePanel.Location = new System.Drawing.Point(3, 3);
			this._titlePanel.Name = "_titlePanel";
			this._titlePanel.Size = new System.Drawing.Size(862, 70);
			this._titlePanel.TabIndex = 105;
			// _logoPictureBox
			this._logoPictureBox.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this._logoPictureBox.Location = new System.Drawing.Point(1, 1);
			this._logoPictureBox.Name = "_logoPictureBox";
			this._logoPictureBox.Size = new System.Drawing.Size(200, 69);
			this._logoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
			this._logoPictureBox.TabIndex = 108;
			this._logoPictureBox.TabStop = false;
			// _titleLabel
			this._titleLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this._titleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this._titleLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this._titleLabel.Location = new System.Drawing.Point(207, 3);
			this._titleLabel.Name = "_titleLabel";
			this._titleLabel.Size = new System.Drawing.Size(652, 67);
			this._titleLabel.TabIndex = 7;
			this._titleLabel.Text = "Sample Form";
			this._titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// _buttonFlowLayoutPanel
			this._buttonFlowLayoutPanel.AutoSize = true;
			this._buttonFlowLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this._buttonFlowLayoutPanel.Controls.Add(this._newUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._copyUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._deleteUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._saveUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._newLocationUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._generalHideUltraButton);
			this._buttonFlowLayoutPanel.Controls.Add(this._pageNavigationControl);
			this._buttonFlowLayoutPanel.Location = new System.Drawing.Point(3, 79);
			this._buttonFlowLayoutPanel.Name = "_buttonFlowLayoutPanel";
			this._buttonFlowLayoutPanel.Size = new System.Drawing.Size(614, 30);
			this._buttonFlowLayoutPanel.TabIndex = 112;
			// _newUltraButton
			this._newUltraButton.AutoSize = true;
			this._newUltraButton.Location = new System.Drawing.Point(0, 3);
			this._newUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._newUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._newUltraButton.Name = "_newUltraButton";
			this._newUltraButton.Size = new System.Drawing.Size(75, 24);
			this._newUltraButton.TabIndex = 111;
			this._newUltraButton.Text = "New";
			this._newUltraButton.Click += new System.EventHandler(this.NewUltraButton_Click);
			// _copyUltraButton
			this._copyUltraButton.AutoSize = true;
			this._copyUltraButton.Location = new System.Drawing.Point(75, 3);
			this._copyUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._copyUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._copyUltraButton.Name = "_copyUltraButton";
			this._copyUltraButton.Size = new System.Drawing.Size(75, 24);
			this._copyUltraButton.TabIndex = 110;
			this._copyUltraButton.Text = "Copy";
			this._copyUltraButton.Click += new System.EventHandler(this.CopyUltraButton_Click);
			// _deleteUltraButton
			this._deleteUltraButton.AutoSize = true;
			this._deleteUltraButton.Location = new System.Drawing.Point(150, 3);
			this._deleteUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._deleteUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._deleteUltraButton.Name = "_deleteUltraButton";
			this._deleteUltraButton.Size = new System.Drawing.Size(75, 24);
			this._deleteUltraButton.TabIndex = 115;
			this._deleteUltraButton.Text = "Delete";
			this._deleteUltraButton.Click += new System.EventHandler(this.DeleteUltraButton_Click);
			// _saveUltraButton
			this._saveUltraButton.AutoSize = true;
			this._saveUltraButton.Location = new System.Drawing.Point(225, 3);
			this._saveUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._saveUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._saveUltraButton.Name = "_saveUltraButton";
			this._saveUltraButton.Size = new System.Drawing.Size(75, 24);
			this._saveUltraButton.TabIndex = 112;
			this._saveUltraButton.Text = "Save";
			this._saveUltraButton.Click += new System.EventHandler(this.SaveUltraButton_Click);
			// _newLocationUltraButton
			this._newLocationUltraButton.AutoSize = true;
			this._newLocationUltraButton.Location = new System.Drawing.Point(300, 3);
			this._newLocationUltraButton.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._newLocationUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._newLocationUltraButton.Name = "_newLocationUltraButton";
			this._newLocationUltraButton.Size = new System.Drawing.Size(83, 24);
			this._newLocationUltraButton.TabIndex = 114;
			this._newLocationUltraButton.Text = "New Location";
			this._newLocationUltraButton.Click += new System.EventHandler(this.NewLocationUltraButton_Click);
			// _generalHideUltraButton
			this._generalHideUltraButton.AutoSize = true;
			this._generalHideUltraButton.Location = new System.Drawing.Point(386, 3);
			this._generalHideUltraButton.MinimumSize = new System.Drawing.Size(75, 23);
			this._generalHideUltraButton.Name = "_generalHideUltraButton";
			this._generalHideUltraButton.Size = new System.Drawing.Size(75, 24);
			this._generalHideUltraButton.TabIndex = 116;
			this._generalHideUltraButton.Text = "General";
			this._generalHideUltraButton.Click += new System.EventHandler(this.GeneralHideUltraButton_Click);
			// _pageNavigationControl
			this._pageNavigationControl.AutoSize = true;
			this._pageNavigationControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this._pageNavigationControl.Location = new System.Drawing.Point(464, 3);
			this._pageNavigationControl.Margin = new System.Windows.Forms.Padding(0, 3, 0, 3);
			this._pageNavigationControl.Name = "_pageNavigationControl";
			this._pageNavigationControl.PageTotal = 0;
			this._pageNavigationControl.Size = new System.Drawing.Size(150, 24);
			this._pageNavigationControl.TabIndex = 109;
			this._pageNavigationControl.PageChange += new System.EventHandler<EDGE.CustomForms.Controls.NavigationControl.PageChangeEventArgs>(this.PageNavigationControlPageChange);
			// _generalGroupBox
			this._generalGroupBox.AutoSize = true;
			this._generalGroupBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this._generalGroupBox.Controls.Add(this._generalFlowLayoutPanel);
			this._generalGroupBox.Location = new System.Drawing.Point(3, 115);
			this._generalGroupBox.Name = "_generalGroupBox";
			this._generalGroupBox.Size = new System.Drawing.Size(842, 111);
			this._generalGroupBox.TabIndex = 111;
			this._generalGroupBox.TabStop = false;
			this._generalGroupBox.Text = "General";
			// _generalFlowLayoutPanel
			this._generalFlowLayoutPanel.AutoSize = true;
			this._generalFlowLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this._generalFlowLayoutPanel.Controls.Add(this._taskCodeProxyControl);
			this._generalFlowLayoutPanel.Controls.Add(this._taskDescProxyControl);
			this._generalFlowLayoutPanel.Controls.Add(this._taskContactProxyControl);
			this._generalFlowLayoutPanel.Controls.Add(this._sampleSamplerProxyControl);
			this._generalFlowLayoutPanel.Controls.Add(this._sampleWeatherProxyControl);
			this._generalFlowLayoutPanel.Controls.Add(this._sampleStartDateProxyControl);
			this._generalFlowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this._generalFlowLayoutPanel.Location = new System.Drawing.Point(3, 16);
			this._generalFlowLayoutPanel.MaximumSize = new System.Drawing.Size(1000, 0);
			this._generalFlowLayoutPanel.Name = "_generalFlowLayoutPanel";
			this._generalFlowLayoutPanel.Size = new System.Drawing.Size(836, 92);
			this._generalFlowLayoutPanel.TabIndex = 0;
			// _taskCodeProxyControl
			this._taskCodeProxyControl.EdgeFormat = null;
			this._taskCodeProxyControl.Location = new System.Drawing.Point(3, 3);
			this._taskCodeProxyControl.Name = "_taskCodeProxyControl";
			this._taskCodeProxyControl.ProxyControlSpacing = 5;
			this._taskCodeProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
			this._taskCodeProxyControl.ProxyDefaultTextboxWidth = null;
			this._taskCodeProxyControl.ProxyFixedWidth = 40;
			this._taskCodeProxyControl.ProxyLabelOverride = "Project Number";
			this._taskCodeProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._taskCodeProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_taskCodeProxyControl.ProxyListOverride")));
			this._taskCodeProxyControl.ProxyListOverrideSeperator = null;
			this._taskCodeProxyControl.ProxyMultiLineTextBox = false;
			this._taskCodeProxyControl.ProxySectionField = "task_code";
			this._taskCodeProxyControl.ProxySectionName = "Task_v1";
			this._taskCodeProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._taskCodeProxyControl.RadioCheckDisplayText = true;
			this._taskCodeProxyControl.RadioCheckTextAbove = false;
			this._taskCodeProxyControl.ReadOnly = false;
			this._taskCodeProxyControl.Size = new System.Drawing.Size(412, 22);
			this._taskCodeProxyControl.TabIndex = 1;
			this._taskCodeProxyControl.ToggleButtonLeftToRightFlow = true;
			// _taskDescProxyControl
			this._taskDescProxyControl.EdgeFormat = null;
			this._taskDescProxyControl.Location = new System.Drawing.Point(421, 3);
			this._taskDescProxyControl.Name = "_taskDescProxyControl";
			this._taskDescProxyControl.ProxyControlSpacing = 5;
			this._taskDescProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
			this._taskDescProxyControl.ProxyDefaultTextboxWidth = null;
			this._taskDescProxyControl.ProxyFixedWidth = 40;
			this._taskDescProxyControl.ProxyLabelOverride = "Project Name";
			this._taskDescProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._taskDescProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_taskDescProxyControl.ProxyListOverride")));
			this._taskDescProxyControl.ProxyListOverrideSeperator = null;
			this._taskDescProxyControl.ProxyMultiLineTextBox = false;
			this._taskDescProxyControl.ProxySectionField = "task_desc";
			this._taskDescProxyControl.ProxySectionName = "Task_v1";
			this._taskDescProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._taskDescProxyControl.RadioCheckDisplayText = true;
			this._taskDescProxyControl.RadioCheckTextAbove = false;
			this._taskDescProxyControl.ReadOnly = false;
			this._taskDescProxyControl.Size = new System.Drawing.Size(412, 30);
			this._taskDescProxyControl.TabIndex = 0;
			this._taskDescProxyControl.ToggleButtonLeftToRightFlow = true;
			// _taskContactProxyControl
			this._taskContactProxyControl.EdgeFormat = null;
			this._taskContactProxyControl.Location = new System.Drawing.Point(3, 39);
			this._taskContactProxyControl.Name = "_taskContactProxyControl";
			this._taskContactProxyControl.ProxyControlSpacing = 5;
			this._taskContactProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
			this._taskContactProxyControl.ProxyDefaultTextboxWidth = null;
			this._taskContactProxyControl.ProxyFixedWidth = 40;
			this._taskContactProxyControl.ProxyLabelOverride = "Project Manager";
			this._taskContactProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._taskContactProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_taskContactProxyControl.ProxyListOverride")));
			this._taskContactProxyControl.ProxyListOverrideSeperator = null;
			this._taskContactProxyControl.ProxyMultiLineTextBox = false;
			this._taskContactProxyControl.ProxySectionField = "contact";
			this._taskContactProxyControl.ProxySectionName = "Task_v1";
			this._taskContactProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._taskContactProxyControl.RadioCheckDisplayText = true;
			this._taskContactProxyControl.RadioCheckTextAbove = false;
			this._taskContactProxyControl.ReadOnly = false;
			this._taskContactProxyControl.Size = new System.Drawing.Size(412, 22);
			this._taskContactProxyControl.TabIndex = 2;
			this._taskContactProxyControl.ToggleButtonLeftToRightFlow = true;
			// _sampleSamplerProxyControl
			this._sampleSamplerProxyControl.EdgeFormat = null;
			this._sampleSamplerProxyControl.Location = new System.Drawing.Point(421, 39);
			this._sampleSamplerProxyControl.Name = "_sampleSamplerProxyControl";
			this._sampleSamplerProxyControl.ProxyControlSpacing = 5;
			this._sampleSamplerProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
			this._sampleSamplerProxyControl.ProxyDefaultTextboxWidth = null;
			this._sampleSamplerProxyControl.ProxyFixedWidth = 40;
			this._sampleSamplerProxyControl.ProxyLabelOverride = "Field Personnel";
			this._sampleSamplerProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._sampleSamplerProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_sampleSamplerProxyControl.ProxyListOverride")));
			this._sampleSamplerProxyControl.ProxyListOverrideSeperator = null;
			this._sampleSamplerProxyControl.ProxyMultiLineTextBox = false;
			this._sampleSamplerProxyControl.ProxySectionField = "Sampler";
			this._sampleSamplerProxyControl.ProxySectionName = "FieldSample_v1";
			this._sampleSamplerProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._sampleSamplerProxyControl.RadioCheckDisplayText = true;
			this._sampleSamplerProxyControl.RadioCheckTextAbove = false;
			this._sampleSamplerProxyControl.ReadOnly = false;
			this._sampleSamplerProxyControl.Size = new System.Drawing.Size(412, 22);
			this._sampleSamplerProxyControl.TabIndex = 3;
			this._sampleSamplerProxyControl.ToggleButtonLeftToRightFlow = true;
			// _sampleWeatherProxyControl
			this._sampleWeatherProxyControl.EdgeFormat = null;
			this._sampleWeatherProxyControl.Location = new System.Drawing.Point(3, 67);
			this._sampleWeatherProxyControl.Name = "_sampleWeatherProxyControl";
			this._sampleWeatherProxyControl.ProxyControlSpacing = 5;
			this._sampleWeatherProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.TextBoxDropDown;
			this._sampleWeatherProxyControl.ProxyDefaultTextboxWidth = null;
			this._sampleWeatherProxyControl.ProxyFixedWidth = 40;
			this._sampleWeatherProxyControl.ProxyLabelOverride = "Weather";
			this._sampleWeatherProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._sampleWeatherProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_sampleWeatherProxyControl.ProxyListOverride")));
			this._sampleWeatherProxyControl.ProxyListOverrideSeperator = null;
			this._sampleWeatherProxyControl.ProxyMultiLineTextBox = false;
			this._sampleWeatherProxyControl.ProxySectionField = "weather_condition_1";
			this._sampleWeatherProxyControl.ProxySectionName = "FieldSample_v1";
			this._sampleWeatherProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._sampleWeatherProxyControl.RadioCheckDisplayText = true;
			this._sampleWeatherProxyControl.RadioCheckTextAbove = false;
			this._sampleWeatherProxyControl.ReadOnly = false;
			this._sampleWeatherProxyControl.Size = new System.Drawing.Size(412, 22);
			this._sampleWeatherProxyControl.TabIndex = 4;
			this._sampleWeatherProxyControl.ToggleButtonLeftToRightFlow = true;
			// _sampleStartDateProxyControl
			this._sampleStartDateProxyControl.EdgeFormat = null;
			this._sampleStartDateProxyControl.Location = new System.Drawing.Point(421, 67);
			this._sampleStartDateProxyControl.Name = "_sampleStartDateProxyControl";
			this._sampleStartDateProxyControl.ProxyControlSpacing = 5;
			this._sampleStartDateProxyControl.ProxyControlType = EDGE.CustomForms.Controls.ProxyControl.ControlType.Date;
			this._sampleStartDateProxyControl.ProxyDefaultTextboxWidth = null;
			this._sampleStartDateProxyControl.ProxyFixedWidth = 40;
			this._sampleStartDateProxyControl.ProxyLabelOverride = "Date";
			this._sampleStartDateProxyControl.ProxyLayout = EDGE.CustomForms.Controls.ProxyControl.Layout.SideBySide;
			this._sampleStartDateProxyControl.ProxyListOverride = ((System.Collections.Generic.List<string>)(resources.GetObject("_sampleStartDateProxyControl.ProxyListOverride")));
			this._sampleStartDateProxyControl.ProxyListOverrideSeperator = null;
			this._sampleStartDateProxyControl.ProxyMultiLineTextBox = false;
			this._sampleStartDateProxyControl.ProxySectionField = "sample_date";
			this._sampleStartDateProxyControl.ProxySectionName = "FieldSample_v1";
			this._sampleStartDateProxyControl.ProxySizeMethod = EDGE.CustomForms.Controls.ProxyControl.SizeMethod.Auto;
			this._sampleStartDateProxyControl.RadioCheckDisplayText = true;
			this._sampleStartDateProxyControl.RadioCheckTextAbove = false;
			this._sampleStartDateProxyControl.ReadOnly = false;
			this._sampleStartDateProxyControl.Size = new System.Drawing.Size(412, 22);
			this._sampleStartDateProxyControl.TabIndex = 5;
			this._sampleStartDateProxyControl.ToggleButtonLeftToRightFlow = true;
			// _sampleDataSectionControlAutoSize
			this._sampleDataSectionControlAutoSize.EdgeFormat = null;
			this._sampleDataSectionControlAutoSize.Location = new System.Drawing.Point(3, 232);
			this._sampleDataSectionControlAutoSize.Minimized = true;
			this._sampleDataSectionControlAutoSize.Name = "_sampleDataSectionControlAutoSize";
			this._sampleDataSectionControlAutoSize.NoRowEventHandler = null;
			this._sampleDataSectionControlAutoSize.SectionName = null;
			this._sampleDataSectionControlAutoSize.SectionTitle = "Sample";
			this._sampleDataSectionControlAutoSize.Size = new System.Drawing.Size(895, 237);
			this._sampleDataSectionControlAutoSize.TabIndex = 2;
			this._sampleDataSectionControlAutoSize.TabStop = false;
			this._sampleDataSectionControlAutoSize.Text = "Sample";
			this._sampleDataSectionControlAutoSize.SizeChanged += new System.EventHandler(this.SampleDataSectionControlAutoSize_SizeChanged);
			// _signature1UltraExpandableGroupBox
			this._signature1UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel2);
			this._signature1UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(895, 185);
			this._signature1UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 475);
			this._signature1UltraExpandableGroupBox.Name = "_signature1UltraExpandableGroupBox";
			this._signature1UltraExpandableGroupBox.Size = new System.Drawing.Size(895, 185);
			this._signature1UltraExpandableGroupBox.TabIndex = 106;
			this._signature1UltraExpandableGroupBox.Text = "Signature";
			this._signature1UltraExpandableGroupBox.Visible = false;
			// ultraExpandableGroupBoxPanel2
			this.ultraExpandableGroupBoxPanel2.Controls.Add(this.ucSignature1);
			this.ultraExpandableGroupBoxPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ultraExpandableGroupBoxPanel2.Location = new System.Drawing.Point(3, 19);
			this.ultraExpandableGroupBoxPanel2.Name = "ultraExpandableGroupBoxPanel2";
			this.ultraExpandableGroupBoxPanel2.Size = new System.Drawing.Size(889, 163);
			this.ultraExpandableGroupBoxPanel2.TabIndex = 0;
			// ucSignature1
			this.ucSignature1.DataRow = null;
			this.ucSignature1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ucSignature1.EDGEFormat = null;
			this.ucSignature1.Location = new System.Drawing.Point(0, 0);
			this.ucSignature1.Name = "ucSignature1";
			this.ucSignature1.ShowControlPanel = true;
			this.ucSignature1.SignatureName = null;
			this.ucSignature1.Size = new System.Drawing.Size(889, 163);
			this.ucSignature1.TabIndex = 0;
			this.ucSignature1.TabName = null;
			// _signature2UltraExpandableGroupBox
			this._signature2UltraExpandableGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this._signature2UltraExpandableGroupBox.Controls.Add(this.ultraExpandableGroupBoxPanel4);
			this._signature2UltraExpandableGroupBox.ExpandedSize = new System.Drawing.Size(892, 185);
			this._signature2UltraExpandableGroupBox.Location = new System.Drawing.Point(3, 666);
			this._signature2UltraExpandableGroupBox.Name = "_signature2UltraExpandableGroupBox";
			this._signature2UltraExpandableGroupBox.Size = new System.Drawing.Size(892, 185);
			this._signature2UltraExpandableGroupBox.TabIndex = 110;
			this._signature2UltraExpandableGroupBox.Text = "Signature";
			this._signature2UltraExpandableGroupBox.Visible = false;
			// ultraExpandableGroupBoxPanel4
			this.ultraExpandableGroupBoxPanel4.Controls.Add(this.ucSignature2);
			this.ultraExpandableGroupBoxPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ultraExpandableGroupBoxPanel4.Location = new System.Drawing.Point(3, 19);
			this.ultraExpandableGroupBoxPanel4.Name = "ultraExpandableGroupBoxPanel4";
			this.ultraExpandableGroupBoxPanel4.Size = new System.Drawing.Size(886, 163);
			this.ultraExpandableGroupBoxPanel4.TabIndex = 0;
			// ucSignature2
			this.ucSignature2.DataRow = null;
			this.ucSignature2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ucSignature2.EDGEFormat = null;
			this.ucSignature2.Location = new System.Drawing.Point(0, 0);
			this.ucSignature2.Name = "ucSignature2";
			this.ucSignature2.ShowControlPanel = true;
			this.ucSignature2.SignatureName = null;
			this.ucSignature2.Size = new System.Drawing.Size(886, 163);
			this.ucSignature2.TabIndex = 0;
			this.ucSignature2.TabName = null;
			// _edgePrintDocument
			this._edgePrintDocument.Control = this._mainFlowLayoutPanel;
			this._edgePrintDocument.HorazontalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.HorazontalPresentation.Center;
			this._edgePrintDocument.IgnorePanels = false;
			this._edgePrintDocument.PageBreakOnControl = false;
			this._edgePrintDocument.VerticalPresentationValue = SyreRa.EDGE.Extra.Controls.EDGEPrintDocument.VerticalPresentation.Top;
			// _ultraPrintPreviewDialog
			this._ultraPrintPreviewDialog.Document = this._edgePrintDocument;
			this._ultraPrintPreviewDialog.Name = "_ultraPrintPreviewDialog";
			// fileSystemWatcher1
			this.fileSystemWatcher1.EnableRaisingEvents = true;
			this.fileSystemWatcher1.SynchronizingObject = this;
			// SampleForm
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(1066, 673);
			this.Controls.Add(this.TemplateForm_Fill_Panel);
			this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Left);
			this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Right);
			this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Bottom);
			this.Controls.Add(this._SurfaceWaterMonitoring_Toolbars_Dock_Area_Top);
			this.Name = "SampleForm";
			this.ShowIcon = false;
			this.Text = "Sample Form";
			((System.ComponentModel.ISupportInitialize)(this._ultraToolbarsManager)).EndInit();
			this.TemplateForm_Fill_Panel.ResumeLayout(false);
			this._mainFlowLayoutPanel.ResumeLayout(false);
			this._mainFlowLayoutPanel.PerformLayout();
			this._titlePanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._logoPictureBox)).EndInit();
			this._buttonFlowLayoutPanel.ResumeLayout(false);
			this._buttonFlowLayoutPanel.PerformLayout();
			this._generalGroupBox.ResumeLayout(false);
			this._generalGroupBox.PerformLayout();
			this._generalFlowLayoutPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._signature1UltraExpandableGroupBox)).EndInit();
			this._signature1UltraExpandableGroupBox.ResumeLayout(false);
			this.ultraExpandableGroupBoxPanel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this._signature2UltraExpandableGroupBox)).EndInit();
			this._signature2UltraExpandableGroupBox.ResumeLayout(false);
			this.ultraExpandableGroupBoxPanel4.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.fileSystemWatcher1)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

	}
}
