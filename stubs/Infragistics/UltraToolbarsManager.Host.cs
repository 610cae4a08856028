// Stand-in for the Infragistics tool bars (Infragistics.Win.UltraWinToolbars): the manager's ribbon groups and tool bars
// are shown as Windows Forms ToolStrips in its dock areas; a click raises ToolClick with the manager's tool of that key
// (tools of the same key share their properties, shown again when one changes), a state button toggles Checked first.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolbars
{
	public enum ToolDisplayStyle { Default, ImageOnlyOnToolbars, TextOnlyAlways, TextOnlyInMenus, ImageAndText, DefaultForToolType }
	public enum ToolbarStyle { Default, Office2000, OfficeXP, Office2003, VisualStudio2005, Office2007, Office2010, Office2013, WindowsVista, Office }
	public enum DockedPosition { Top, Bottom, Left, Right, Floating }
	public enum LabelMenuDisplayStyle { Default, Standard, Header }
	public enum RibbonToolSize { Default, Normal, Large, ImageOnly, ImageOnlyLarge }

	public partial class AppearancesHolder
	{
		public Appearance Appearance { get; set; } = new Appearance();
	}

	public partial class SharedProps
	{
		private string _caption;
		private bool _enabled = true;
		private bool _visible = true;

		internal Action Changed;

		public string Caption { get { return _caption; } set { _caption = value; Changed?.Invoke(); } }
		/// <summary>
		/// Setting ToolTipText, unlike Caption, Enabled and Visible, calls no refresh, so in this
		/// stub a new tip shows only after the next refresh.
		/// </summary>
		public string ToolTipText { get; set; }
		public bool Enabled { get { return _enabled; } set { _enabled = value; Changed?.Invoke(); } }
		public bool Visible { get { return _visible; } set { _visible = value; Changed?.Invoke(); } }
		public ToolDisplayStyle DisplayStyle { get; set; }
		public AppearancesHolder AppearancesSmall { get; } = new AppearancesHolder();
		public AppearancesHolder AppearancesLarge { get; } = new AppearancesHolder();
	}

	public partial class InstanceProps
	{
		public bool IsFirstInGroup { get; set; }
		public string Caption { get; set; }
		public bool Visible { get; set; } = true;
	}

	public partial class ToolBase
	{
		private SharedProps _shared = new SharedProps();

		public ToolBase(string key)
		{
			Key = key;
			_shared.Changed = () => Manager?.Refresh();
		}

		public string Key { get; }
		public object Tag { get; set; }
		public string CustomizedCaption { get; set; }
		public InstanceProps InstanceProps { get; } = new InstanceProps();
		public SharedProps SharedProps => Manager?.Tools.Owner(Key, this)?._shared ?? _shared;
		public SharedProps SharedPropsInternal => _shared;
		public ToolsCollection ParentCollection { get; internal set; }
		internal UltraToolbarsManager Manager { get; set; }

		/// <summary>The control that shows the tool on a tool bar.</summary>
		internal virtual ToolStripItem CreateItem(ToolBase owner)
		{
			return new ToolStripButton();
		}

		internal virtual void OnClick()
		{
		}
	}

	public partial class ButtonTool : ToolBase
	{
		public ButtonTool(string key) : base(key) { }
	}

	public partial class StateButtonTool : ToolBase
	{
		private bool _checked;

		public StateButtonTool(string key) : base(key) { }

		public StateButtonTool(string key, string optionSetKey) : base(key)
		{
			OptionSetKey = optionSetKey;
		}

		public string OptionSetKey { get; }

		public bool Checked
		{
			get { return _checked; }
			set
			{
				_checked = value;
				Manager?.Refresh();
			}
		}

		internal override ToolStripItem CreateItem(ToolBase owner)
		{
			return new ToolStripButton { Checked = ((StateButtonTool)owner).Checked };
		}

		/// <summary>
		/// Only this tool flips here; other state buttons of the same OptionSetKey are not
		/// unchecked, unlike an Infragistics option set, which keeps one of them checked.
		/// </summary>
		internal override void OnClick()
		{
			_checked = !_checked;
		}
	}

	public partial class LabelTool : ToolBase
	{
		public LabelTool(string key) : base(key) { }

		internal override ToolStripItem CreateItem(ToolBase owner) => new ToolStripLabel();
	}

	public partial class TextBoxTool : ToolBase
	{
		public TextBoxTool(string key) : base(key) { }

		/// <summary>
		/// Text is only stored in this stub: the tool is shown as a plain button with no box to
		/// type in.
		/// </summary>
		public string Text { get; set; }
	}

	public partial class FontListTool : ToolBase
	{
		/// <summary>
		/// Shown as a plain button in this stub, with no list of fonts.
		/// </summary>
		public FontListTool(string key) : base(key) { }
	}

	public partial class PopupMenuTool : ToolBase
	{
		public PopupMenuTool(string key) : base(key)
		{
			Tools = new ToolsCollection(null) { OwnerTool = this };
		}

		public ToolsCollection Tools { get; }

		internal override ToolStripItem CreateItem(ToolBase owner)
		{
			ToolStripDropDownButton button = new ToolStripDropDownButton();
			foreach (ToolBase tool in ((PopupMenuTool)owner).Tools)
			{
				ToolBase shared = Manager?.Tools.Owner(tool.Key, tool) ?? tool;
				// Menu entries are plain text items in this stub, so a state button in a menu
				// shows no check mark.
				ToolStripItem item = button.DropDownItems.Add(shared.SharedPropsInternal.Caption ?? tool.Key);
				// a menu inside the menu gets its items when it opens
				if (shared is PopupMenuTool)
				{
					ToolStripMenuItem menu = (ToolStripMenuItem)item;
					menu.DropDownItems.Add(string.Empty);
					menu.DropDownOpening += (s, e) =>
					{
						menu.DropDownItems.Clear();
						menu.DropDownItems.AddRange(((ToolStripDropDownItem)CreateItem(shared)).DropDownItems.Cast<ToolStripItem>().ToArray());
					};
				}
				else
					item.Click += (s, e) => Manager?.Click(shared);
			}
			return button;
		}
	}

	public partial class OptionSet
	{
		public OptionSet(string key)
		{
			Key = key;
		}

		public string Key { get; }
	}

	public partial class ToolsCollection : IEnumerable<ToolBase>
	{
		private readonly List<ToolBase> _tools = new List<ToolBase>();
		private readonly UltraToolbarsManager _manager;

		internal ToolsCollection(UltraToolbarsManager manager)
		{
			_manager = manager;
		}

		internal ToolBase OwnerTool { get; set; }

		private UltraToolbarsManager ToolsManager => _manager ?? OwnerTool?.Manager;

		public int Count => _tools.Count;

		public ToolBase this[int index] => _tools[index];

		/// <summary>The tool of the key (keys compare without case).</summary>
		public ToolBase this[string key] => _tools.FirstOrDefault(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)) ?? throw new KeyNotFoundException(key);

		public bool Exists(string key) => _tools.Any(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase));

		internal ToolBase Owner(string key, ToolBase fallback) => _tools.FirstOrDefault(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)) ?? fallback;

		public ToolBase Add(ToolBase tool)
		{
			tool.ParentCollection = this;
			if (_manager != null)
				tool.Manager = _manager;
			_tools.Add(tool);
			_manager?.Refresh();
			return tool;
		}

		public void AddRange(ToolBase[] tools)
		{
			foreach (ToolBase tool in tools)
				Add(tool);
		}

		public ToolBase AddTool(string key)
		{
			return InsertTool(_tools.Count, key);
		}

		public ToolBase InsertTool(int index, string key)
		{
			ToolBase tool = ToolsManager?.Tools.Owner(key, null) ?? new ButtonTool(key);
			_tools.Insert(index, tool);
			ToolsManager?.Refresh();
			return tool;
		}

		public void Remove(ToolBase tool)
		{
			_tools.Remove(tool);
			_manager?.Refresh();
		}

		public void Clear()
		{
			_tools.Clear();
			_manager?.Refresh();
		}

		public IEnumerator<ToolBase> GetEnumerator() => _tools.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class ToolbarSettings
	{
		public DefaultableBoolean AllowCustomize { get; set; }
		public DefaultableBoolean AllowHiding { get; set; }
		public DefaultableBoolean ForceSerialization { get; set; }
	}

	public partial class MenuSettings
	{
		public LabelMenuDisplayStyle LabelDisplayStyle { get; set; }
		public ToolDisplayStyle ToolDisplayStyle { get; set; }
		public DefaultableBoolean UseLargeImages { get; set; }
	}

	public partial class UltraToolbar
	{
		private bool _visible = true;

		public UltraToolbar(string key)
		{
			Key = key;
			NonInheritedTools = new ToolsCollection(null);
		}

		public string Key { get; }
		public string Text { get; set; }
		public bool Visible { get { return _visible; } set { _visible = value; Manager?.Refresh(); } }
		public int DockedColumn { get; set; }
		public int DockedRow { get; set; }
		public DockedPosition DockedPosition { get; set; }
		public Point FloatingLocation { get; set; }
		public Size FloatingSize { get; set; }
		public bool IsMainMenuBar { get; set; }
		public ToolsCollection NonInheritedTools { get; }
		public ToolsCollection Tools => NonInheritedTools;
		public ToolbarSettings Settings { get; } = new ToolbarSettings();
		internal UltraToolbarsManager Manager { get; set; }
	}

	public partial class ToolbarsCollection : IEnumerable<UltraToolbar>
	{
		private readonly List<UltraToolbar> _toolbars = new List<UltraToolbar>();
		private readonly UltraToolbarsManager _manager;

		internal ToolbarsCollection(UltraToolbarsManager manager)
		{
			_manager = manager;
		}

		public int Count => _toolbars.Count;
		public UltraToolbar this[int index] => _toolbars[index];
		public UltraToolbar this[string key] => _toolbars.First(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase));

		public void AddRange(UltraToolbar[] toolbars)
		{
			_toolbars.AddRange(toolbars);
			foreach (UltraToolbar toolbar in toolbars)
				toolbar.Manager = _manager;
			_manager.Refresh();
		}

		public IEnumerator<UltraToolbar> GetEnumerator() => _toolbars.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class RibbonGroup
	{
		public RibbonGroup(string key)
		{
			Key = key;
			Tools = new ToolsCollection(null);
		}

		public string Key { get; }
		public string Caption { get; set; }
		public bool Visible { get; set; } = true;
		public RibbonToolSize PreferredToolSize { get; set; }
		public ToolsCollection Tools { get; }
	}

	public partial class RibbonGroupsCollection : List<RibbonGroup>
	{
		public RibbonGroup this[string key] => this.First(g => string.Equals(g.Key, key, StringComparison.OrdinalIgnoreCase));

		public bool Exists(string key) => this.Any(g => string.Equals(g.Key, key, StringComparison.OrdinalIgnoreCase));

		public RibbonGroup Add(string key)
		{
			RibbonGroup group = new RibbonGroup(key) { Caption = key };
			Add(group);
			return group;
		}
	}

	public partial class RibbonTab
	{
		public RibbonTab(string key)
		{
			Key = key;
		}

		public string Key { get; }
		public string Caption { get; set; }
		public RibbonGroupsCollection Groups { get; } = new RibbonGroupsCollection();
	}

	public partial class QuickAccessToolbar
	{
		public bool Visible { get; set; }
	}

	public partial class Ribbon
	{
		public bool Visible { get; set; }
		public List<RibbonTab> NonInheritedRibbonTabs { get; } = new List<RibbonTab>();
		public List<RibbonTab> Tabs => NonInheritedRibbonTabs;
		public QuickAccessToolbar QuickAccessToolbar { get; } = new QuickAccessToolbar();
	}

	public partial class EventManager
	{
		public bool AllEventsEnabled { get; set; } = true;
	}

	public partial class ToolClickEventArgs : EventArgs
	{
		public ToolClickEventArgs(ToolBase tool)
		{
			Tool = tool;
		}

		public ToolBase Tool { get; }
	}

	public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

	public partial class BeforeToolbarListDropdownEventArgs : CancelEventArgs
	{
	}

	public delegate void BeforeToolbarListDropdownEventHandler(object sender, BeforeToolbarListDropdownEventArgs e);

	public partial class UltraToolbarsManager : Component, ISupportInitialize
	{
		private readonly List<UltraToolbarsDockArea> _dockAreas = new List<UltraToolbarsDockArea>();
		private bool _initializing;

		public UltraToolbarsManager()
		{
			Tools = new ToolsCollection(this);
			Toolbars = new ToolbarsCollection(this);
		}

		public UltraToolbarsManager(IContainer container) : this()
		{
			container?.Add(this);
		}

		public event ToolClickEventHandler ToolClick;
		/// <summary>
		/// Never raised in this stub.
		/// </summary>
		public event BeforeToolbarListDropdownEventHandler BeforeToolbarListDropdown;

		public ToolsCollection Tools { get; }
		public ToolbarsCollection Toolbars { get; }
		public List<OptionSet> OptionSets { get; } = new List<OptionSet>();
		public Ribbon Ribbon { get; } = new Ribbon();
		public MenuSettings MenuSettings { get; } = new MenuSettings();
		public ToolbarSettings ToolbarSettings { get; } = new ToolbarSettings();
		public EventManager EventManager { get; } = new EventManager();
		/// <summary>
		/// Appearance, Style and the other settings from here down are only stored in this stub and
		/// change nothing on screen.
		/// </summary>
		public Appearance Appearance { get; set; }
		public int DesignerFlags { get; set; }
		public Control DockWithinContainer { get; set; }
		public Type DockWithinContainerBaseType { get; set; }
		public bool IsGlassSupported { get; set; }
		public bool LockToolbars { get; set; }
		public bool Office2007UICompatibility { get; set; }
		public int ShowFullMenusDelay { get; set; }
		public bool ShowQuickCustomizeButton { get; set; }
		public ToolbarStyle Style { get; set; }

		public void BeginInit() => _initializing = true;

		public void EndInit()
		{
			_initializing = false;
			Refresh();
		}

		internal void AddDockArea(UltraToolbarsDockArea area)
		{
			_dockAreas.Add(area);
			Refresh();
		}

		/// <summary>Raises ToolClick for the tool (its Checked toggled first for a state button).</summary>
		public void Click(ToolBase tool)
		{
			tool.OnClick();
			if (EventManager.AllEventsEnabled)
				ToolClick?.Invoke(this, new ToolClickEventArgs(tool));
			Refresh();
		}

		/// <summary>Shows the ribbon groups and the tool bars again in the dock areas.</summary>
		internal void Refresh()
		{
			if (_initializing)
				return;
			foreach (UltraToolbarsDockArea area in _dockAreas)
			{
				area.Strip.Items.Clear();
				if (area.DockedPosition == DockedPosition.Top && Ribbon.Visible)
				{
					// Groups of every ribbon tab go side by side on the top strip, with a
					// separator between them; there is no row of ribbon tabs, and the quick access
					// tool bar is not shown.
					foreach (RibbonGroup group in Ribbon.NonInheritedRibbonTabs.SelectMany(t => t.Groups).Where(g => g.Visible))
					{
						if (area.Strip.Items.Count > 0)
							area.Strip.Items.Add(new ToolStripSeparator());
						AddItems(area.Strip, group.Tools);
					}
				}
				// Tool bars share one strip per dock area in list order; DockedRow, DockedColumn
				// and the floating location and size are ignored, so no tool bar floats in this
				// stub.
				foreach (UltraToolbar toolbar in Toolbars.Where(t => t.Visible && t.DockedPosition == area.DockedPosition))
					AddItems(area.Strip, toolbar.NonInheritedTools);
				area.Visible = area.Strip.Items.Count > 0;
				area.Height = area.Strip.Items.Count > 0 ? area.Strip.PreferredSize.Height : 0;
			}
		}

		private void AddItems(ToolStrip strip, ToolsCollection tools)
		{
			foreach (ToolBase instance in tools.Where(t => t.InstanceProps.Visible))
			{
				ToolBase tool = Tools.Owner(instance.Key, instance);
				tool.Manager = this;
				if (!tool.SharedPropsInternal.Visible)
					continue;
				ToolStripItem item = tool.CreateItem(tool);
				item.Name = tool.Key;
				item.Text = instance.InstanceProps.Caption ?? tool.SharedPropsInternal.Caption ?? tool.Key;
				item.ToolTipText = tool.SharedPropsInternal.ToolTipText;
				item.Enabled = tool.SharedPropsInternal.Enabled;
				// Every item shows its text only, whatever DisplayStyle or appearance images are
				// set, unlike Infragistics, which can show images.
				item.DisplayStyle = ToolStripItemDisplayStyle.Text;
				if (!(tool is PopupMenuTool) && !(tool is LabelTool))
					item.Click += (s, e) => Click(tool);
				if (instance.InstanceProps.IsFirstInGroup && strip.Items.Count > 0)
					strip.Items.Add(new ToolStripSeparator());
				strip.Items.Add(item);
			}
		}
	}

	public partial class UltraToolbarsDockArea : Control
	{
		private UltraToolbarsManager _manager;
		private DockedPosition _position;

		public UltraToolbarsDockArea()
		{
			Strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden };
			Controls.Add(Strip);
		}

		internal ToolStrip Strip { get; }

		public AccessibleRole AccessibleRoleValue { get; set; }

		public int InitialResizeAreaExtent { get; set; }

		public DockedPosition DockedPosition
		{
			get { return _position; }
			set
			{
				_position = value;
				// Floating docks to the right, as no dock area floats in this stub.
				Dock = value == DockedPosition.Top ? DockStyle.Top : value == DockedPosition.Bottom ? DockStyle.Bottom : value == DockedPosition.Left ? DockStyle.Left : DockStyle.Right;
				Strip.LayoutStyle = value == DockedPosition.Left || value == DockedPosition.Right ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
			}
		}

		public UltraToolbarsManager ToolbarsManager
		{
			get { return _manager; }
			set
			{
				_manager = value;
				value?.AddDockArea(this);
			}
		}
	}
}
