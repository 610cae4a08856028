// Stand-in for the host program's main window (SyreRa.EDGE.Forms.Main): it opens a format (schema, reference values,
// the format's handler and FormatInfo from <FormatName>_Handler.dll beside the program), opens and saves an EDD (the
// DataSet XML of the EDD tables), offers the task and location filters, creates the format's tabs through
// FormatInfo.CreateITabForm in GetTabOrder() order and calls their Handler_* methods as the host does.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Schema;
using SyreRa.Common;
using SyreRa.EDP;

namespace SyreRa.EDGE.Forms
{
	public partial class Main : Form
	{
		private readonly MenuStrip _menu = new MenuStrip();
		private readonly ToolStripMenuItem _menuFile = new ToolStripMenuItem("&File");
		private readonly ToolStripMenuItem _menuTools = new ToolStripMenuItem("&Tools");
		private readonly ToolStripMenuItem _menuDevices = new ToolStripMenuItem("&Devices");
		private readonly TabControl _tabControl = new TabControl { Dock = DockStyle.Fill };
		private readonly Dictionary<ITabForm, TabPage> _pages = new Dictionary<ITabForm, TabPage>();
		private readonly LiteManager _liteManager = new LiteManager();
		private string _eddFile;
		private bool _maximized;
		private bool _openingFormat;

		// The other parts plug in here, each in a partial file of its own: the configuration tool and the sensor manager
		// (Tools menu), the device plug-ins (Devices menu), sign and submit (File menu), the custom forms (tab names
		// added to the format's, created when the format's FormatInfo does not create them).
		partial void AddConfigurationEntries(ToolStripMenuItem tools);
		partial void AddSensorEntries(ToolStripMenuItem tools);
		partial void AddDeviceEntries(ToolStripMenuItem devices);
		partial void AddSignSubmitEntries(ToolStripMenuItem file);
		partial void AddCustomTabs(List<string> tabNames);
		partial void CreateCustomTab(string tabName, ref ITabForm tab);
		partial void AddImportSnapshotAndSendEntries(ToolStripMenuItem file, ToolStripMenuItem tools);
		partial void AddLiteExportEntries(ToolStripMenuItem file);

		public Main()
		{
			Text = "EDGE";
			Width = 1200;
			Height = 800;
			_menuFile.DropDownItems.Add("Open &Format...", null, (s, e) => Ask(new OpenFileDialog { Filter = "Format schema (*.xsd)|*.xsd" }, OpenFormat));
			_menuFile.DropDownItems.Add("&Open EDD...", null, (s, e) => Ask(new OpenFileDialog { Filter = "EDD (*.xml)|*.xml|All files|*.*" }, OpenEdd));
			_menuFile.DropDownItems.Add("&Save EDD", null, (s, e) => SaveExistingEdd());
			_menuFile.DropDownItems.Add("Save EDD &As...", null, (s, e) => Ask(new SaveFileDialog { Filter = "EDD (*.xml)|*.xml" }, SaveEdd));
			_menuFile.DropDownItems.Add("&Close EDD", null, (s, e) => CloseEdd());
			AddSignSubmitEntries(_menuFile);
			AddLiteExportEntries(_menuFile);
			_menuFile.DropDownItems.Add("E&xit", null, (s, e) => Close());
			AddConfigurationEntries(_menuTools);
			AddSensorEntries(_menuTools);
			AddDeviceEntries(_menuDevices);
			AddImportSnapshotAndSendEntries(_menuFile, _menuTools);
			_menu.Items.AddRange(new ToolStripItem[] { _menuFile, _menuTools, _menuDevices });

			Panel left = new Panel { Dock = DockStyle.Left, Width = 200 };
			_locationChooser.Dock = DockStyle.Fill;
			_taskChooser.Dock = DockStyle.Top;
			CheckBox filter = new CheckBox { Text = "Show selected locations only", Name = "locationFilter", Dock = DockStyle.Bottom };
			filter.CheckedChanged += (s, e) =>
			{
				_locationChooser.FilterBySelection = filter.Checked;
				RaiseLocationChanged();
			};
			left.Controls.Add(_locationChooser);
			left.Controls.Add(filter);
			left.Controls.Add(_taskChooser);
			left.Controls.Add(new Label { Text = "Task / Locations", Name = "taskLocationsLabel", Dock = DockStyle.Top, Height = 18 });
			_intelligentBar.Dock = DockStyle.Bottom;
			_intelligentBar.Height = 60;
			Controls.Add(_tabControl);
			Controls.Add(left);
			Controls.Add(_intelligentBar);
			Controls.Add(_menu);
			MainMenuStrip = _menu;

			_taskChooser.AfterTaskSelected += (s, e) => RaiseTaskFilterChanged();
			_locationChooser.SelectionChanged += (s, e) => RaiseLocationChanged();
			_tabControl.SelectedIndexChanged += (s, e) => RaiseTabSelected();
		}

		private static void Ask(FileDialog dialog, Action<string> action)
		{
			using (dialog)
			{
				if (dialog.ShowDialog() == DialogResult.OK)
					action(dialog.FileName);
			}
		}

		/// <summary>The file of the open EDD (null before it is first saved or opened).</summary>
		public string GetEddFile()
		{
			return _eddFile;
		}

		private IEnumerable<ITabForm> Tabs => _tabs.ToList();

		/// <summary>
		/// Opens the format whose schema is the given file: reference values beside it, the handler and the FormatInfo
		/// from &lt;FormatName&gt;_Handler.dll, then the tabs.
		/// </summary>
		public void OpenFormat(string formatFile)
		{
			CloseFormat();
			Format format = Format.Open(formatFile);
			EddFormatDefinition efd = format.Edd;
			efd.CommentIndicator = GetEdpOptions().GeneralOptions.CommentIndicator;
			// The schema's keys (xs:key of a table element) become the tables' primary keys.
			foreach (XmlSchemaElement element in efd.Schema.Items.OfType<XmlSchemaElement>().Where(e => efd.Tables.Contains(e.Name)))
				foreach (XmlSchemaKey key in element.Constraints.OfType<XmlSchemaKey>())
					efd.Tables[element.Name].PrimaryKey = key.Fields.Cast<XmlSchemaXPath>().Select(f => efd.Tables[element.Name].Columns[f.XPath]).ToArray();
			string pluginFile = Path.Combine(Path.GetDirectoryName(typeof(Main).Assembly.Location), format.FormatName + "_Handler.dll");
			if (File.Exists(pluginFile))
			{
				Assembly plugin = Assembly.LoadFrom(pluginFile);
				Type handlerType = plugin.GetType(format.FormatName + "_Handler") ?? plugin.GetTypes().First(t => typeof(EddCustomHandler).IsAssignableFrom(t));
				efd.CustomHandler = (EddCustomHandler)Activator.CreateInstance(handlerType);
				efd.CustomHandler.AddDataHandlers(ref efd);
				Type infoType = plugin.GetTypes().FirstOrDefault(t => typeof(FormatInfoEQEDD).IsAssignableFrom(t));
				if (infoType != null)
					format.FormatInfo = (FormatInfoEQEDD)Activator.CreateInstance(infoType);
			}
			FormatInfoEQEDD info = format.FormatInfo as FormatInfoEQEDD ?? new FormatInfoEQEDD();
			format.FormatInfo = info;
			info.Format = format;
			format.LocationColKey = info.GetLocationColKey();
			SetFormat(format);
			ApplyCustomCaptions();
			Text = "EDGE - " + format.FormatName;

			List<string> names = (info as IFormatInfoTabProvider)?.GetITabNames() ?? new List<string>();
			AddCustomTabs(names);
			List<string> order = info.GetTabOrder().ToList();
			foreach (string name in names.Where(order.Contains).OrderBy(order.IndexOf).Concat(names.Where(n => !order.Contains(n))).Distinct())
			{
				if (!format.Config.GetTabAvaliablility(name))
					continue;
				ITabForm tab = (info as IFormatInfoTabProvider)?.CreateITabForm(name);
				if (tab == null)
					CreateCustomTab(name, ref tab);
				if (tab != null)
					AddTab(tab, format.Config.GetTabCaption(name));
			}
			EventArgsFormat args = new EventArgsFormat { Format = format };
			info.Handler_AfterFormatOpened(this, args);
			// A tab sets itself up only while it is visible, so each is shown in turn; the tabs hear of a selection
			// only once all have the format.
			_openingFormat = true;
			foreach (ITabForm tab in Tabs)
			{
				_tabControl.SelectedTab = _pages[tab];
				tab.Handler_AfterFormatOpened(this, args);
				tab.Enabled = false;
			}
			_openingFormat = false;
			if (_tabControl.TabCount > 0)
				_tabControl.SelectedIndex = 0;
		}

		private void AddTab(ITabForm tab, string caption)
		{
			Form form = tab.Form;
			form.TopLevel = false;
			form.FormBorderStyle = FormBorderStyle.None;
			form.Dock = DockStyle.Fill;
			TabPage page = new TabPage(caption) { Tag = tab };
			page.Controls.Add(form);
			_pages[tab] = page;
			_tabs.Add(tab);
			_tabControl.TabPages.Add(page);
			form.Show();
		}

		private void CloseFormat()
		{
			if (_format == null)
				return;
			CloseEdd();
			foreach (ITabForm tab in Tabs)
				tab.Form.Dispose();
			List<TabPage> pages = _pages.Values.ToList();
			_tabs.Clear();
			_pages.Clear();
			_tabControl.TabPages.Clear();
			// a page taken out of the tab control is disposed, with its windows
			pages.ForEach(p => p.Dispose());
			_format = null;
		}

		/// <summary>Opens an EDD (DataSet XML of the EDD tables) into the open format.</summary>
		public void OpenEdd(string eddFile)
		{
			CloseEdd();
			EddFormatDefinition efd = _format.Edd;
			EventArgsEdd args = new EventArgsEdd { Edd = efd, Rvf = efd.package };
			foreach (ITabForm tab in Tabs)
				tab.Handler_BeforeEddOpen(this, args);
			SyreRa.EDP.IO.XmlFile.LoadFile(eddFile, efd);
			efd.AcceptChanges();
			_eddFile = eddFile;
			AfterEddOpened(args);
		}

		/// <summary>Starts a new, empty EDD.</summary>
		public void NewEdd()
		{
			CloseEdd();
			EventArgsEdd args = new EventArgsEdd { Edd = _format.Edd, Rvf = _format.Edd.package };
			foreach (ITabForm tab in Tabs)
				tab.Handler_BeforeEddOpen(this, args);
			AfterEddOpened(args);
		}

		private void AfterEddOpened(EventArgsEdd args)
		{
			FormatInfoEQEDD info = (FormatInfoEQEDD)_format.FormatInfo;
			DataTable locations = _format.Edd.Tables[info.GetLocationTableKey()];
			_locationChooser.SetLocations(locations == null ? new DataRow[0] : locations.Rows.Cast<DataRow>().Where(r => !((EddTable)locations).IsCommentRow(r)), info.GetLocationColKey());
			_taskChooser.SetTasks(info.GetTasks(true));
			foreach (ITabForm tab in Tabs)
			{
				tab.Handler_AfterEddOpen(this, args);
				tab.Enabled = true;
			}
			RaiseTabSelected();
		}

		/// <summary>Writes the EDD tables as DataSet XML.</summary>
		public void SaveEdd(string eddFile)
		{
			EventArgsEdd args = new EventArgsEdd { Edd = _format.Edd, Rvf = _format.Edd.package };
			foreach (ITabForm tab in Tabs)
				tab.Handler_BeforeEddSave(this, args);
			_format.Edd.WriteXml(eddFile, XmlWriteMode.IgnoreSchema);
			_format.Edd.AcceptChanges();
			_eddFile = eddFile;
		}

		public void SaveExistingEdd()
		{
			if (_eddFile != null)
				SaveEdd(_eddFile);
			else
				Ask(new SaveFileDialog { Filter = "EDD (*.xml)|*.xml" }, SaveEdd);
		}

		public void CloseEdd()
		{
			if (_format == null)
				return;
			_format.Edd.Clear();
			_locationChooser.SetLocations(new DataRow[0], null);
			_eddFile = null;
			EventArgsEdd args = new EventArgsEdd { Edd = _format.Edd, Rvf = _format.Edd.package };
			foreach (ITabForm tab in Tabs)
			{
				tab.Handler_AfterEddClosed(this, args);
				tab.Enabled = false;
			}
		}

		private void RaiseTaskFilterChanged()
		{
			EventArgsTaskFilter args = new EventArgsTaskFilter();
			if (_taskChooser.GetTask() != null)
				args.Tasks().Add(_taskChooser.GetTask());
			foreach (ITabForm tab in Tabs)
				tab.Handler_AfterTaskFilterChanged(this, args);
		}

		private void RaiseLocationChanged()
		{
			EventArgsLocationFilter args = new EventArgsLocationFilter();
			if (_locationChooser.FilterBySelection)
				args.FilteredLocations = _locationChooser.GetSelectedLocations();
			foreach (ITabForm tab in Tabs)
			{
				tab.Handler_AfterLocationFilterChanged(this, args);
				tab.Handler_AfterLocationSelected(this, _locationChooser);
			}
		}

		private void RaiseTabSelected()
		{
			ITabForm selected = _tabControl.SelectedTab?.Tag as ITabForm;
			SetSelectedITabForm(selected);
			if (selected == null || _format == null || _openingFormat)
				return;
			foreach (ITabForm tab in Tabs)
				tab.Handler_AfterTabSelected(this, selected);
			(selected as ITabExporterLite)?.EnableExportToLite(_liteManager, true);
		}

		/// <summary>The EDGE Lite export the tabs add their forms to.</summary>
		public LiteManager GetLiteManager()
		{
			return _liteManager;
		}

		/// <summary>Selects the tab of the given name; false when the format has no such tab.</summary>
		public bool ShowTab(string name)
		{
			ITabForm tab = _tabs.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase));
			if (tab == null)
				return false;
			_tabControl.SelectedTab = _pages[tab];
			return true;
		}

		/// <summary>Shows the selected tab alone in the window, or the whole window again.</summary>
		public void MaximizeRestore()
		{
			_maximized = !_maximized;
			foreach (Control control in Controls.Cast<Control>().Where(c => c != _tabControl && c != _menu))
				control.Visible = !_maximized;
		}

		private string FormatTabKey(object tab, string key)
		{
			return _format?.FormatName + "." + (tab as ITab)?.Name + "." + key;
		}

		/// <summary>A value a tab keeps for the open format in the user settings.</summary>
		public string GetValueForFormatTab(object tab, string key, string defaultValue)
		{
			return CurrentUser.GetCurrentUser().GetValue(FormatTabKey(tab, key), defaultValue);
		}

		public void SetValueForFormatTab(object tab, string key, object value)
		{
			CurrentUser.GetCurrentUser().SetValue(FormatTabKey(tab, key), Convert.ToString(value));
		}

		/// <summary>
		/// The program: EDGE.exe [format.xsd] [edd.xml] [--tab=name] [--locations=code,code]; without a format,
		/// Formats\EDGE\EDGE.xsd beside it; the tab and the locations are selected at start.
		/// </summary>
		[STAThread]
		public static void Run(string[] args)
		{
			Application.EnableVisualStyles();
			Main main = GetInstance();
			string format = args.FirstOrDefault(a => a.EndsWith(".xsd", StringComparison.OrdinalIgnoreCase)) ?? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Formats", "EDGE", "EDGE.xsd");
			string edd = args.FirstOrDefault(a => !a.StartsWith("--") && !a.EndsWith(".xsd", StringComparison.OrdinalIgnoreCase));
			string tab = args.Where(a => a.StartsWith("--tab=")).Select(a => a.Substring(6)).FirstOrDefault();
			string[] locations = args.Where(a => a.StartsWith("--locations=")).Select(a => a.Substring(12).Split(',')).FirstOrDefault();
			main.Shown += (s, e) =>
			{
				if (File.Exists(format))
					main.OpenFormat(format);
				if (edd != null && main._format != null)
					main.OpenEdd(edd);
				else if (main._format != null)
					main.NewEdd();
				if (tab != null)
					main.ShowTab(tab);
				if (locations != null)
					main._locationChooser.SelectLocations(locations);
			};
			Application.Run(main);
		}
	}
}
