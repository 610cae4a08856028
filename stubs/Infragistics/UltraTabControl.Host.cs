// Stand-in for the Infragistics tab control (Infragistics.Win.UltraWinTabControl), built on a Windows Forms TabControl:
// each UltraTab shows its page; a hidden tab's page is taken out of the control until it is shown again.
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
	public enum UltraTabControlStyle { Default, Flat, PropertyPage, VisualStudio, VisualStudio2005, Wizard, Office2007Ribbon, Excel, NotePage }
	public enum ViewStyle { Default, Standard, Office2003, VisualStudio2005, Office2007, Office }

	public partial class UltraTabPageControl : TabPage
	{
		public UltraTab Tab { get; internal set; }
	}

	public partial class UltraTabSharedControlsPage : TabPage
	{
	}

	public partial class UltraTab
	{
		private bool _visible = true;
		private string _text;

		public UltraTab()
		{
		}

		public UltraTab(bool isSharedControlsTab)
		{
		}

		public string Key { get; set; }

		public object Tag { get; set; }

		public Appearance Appearance { get; set; } = new Appearance();

		internal UltraTabControl Control { get; set; }

		public UltraTabPageControl TabPage { get; set; }

		public string Text
		{
			get { return _text; }
			set
			{
				_text = value;
				if (TabPage != null)
					TabPage.Text = value;
			}
		}

		public int Index => Control == null ? -1 : Control.Tabs.IndexOf(this);

		public bool Visible
		{
			get { return _visible; }
			set
			{
				_visible = value;
				Control?.ShowTabs();
			}
		}

		public bool Selected
		{
			get { return Control != null && Control.SelectedTab == this; }
			set
			{
				if (value && Control != null && TabPage != null && Control.TabPages.Contains(TabPage))
					Control.SelectedTabPage = TabPage;
			}
		}
	}

	public partial class UltraTabsCollection : IEnumerable<UltraTab>
	{
		private readonly List<UltraTab> _tabs = new List<UltraTab>();
		private readonly UltraTabControl _control;

		internal UltraTabsCollection(UltraTabControl control)
		{
			_control = control;
		}

		public int Count => _tabs.Count;
		public UltraTab this[int index] => _tabs[index];
		public UltraTab this[string key] => _tabs.First(t => t.Key == key);
		public int IndexOf(UltraTab tab) => _tabs.IndexOf(tab);

		public void AddRange(UltraTab[] tabs)
		{
			foreach (UltraTab tab in tabs)
			{
				tab.Control = _control;
				if (tab.TabPage != null)
				{
					tab.TabPage.Tab = tab;
					tab.TabPage.Text = tab.Text;
				}
				_tabs.Add(tab);
			}
			_control.ShowTabs();
		}

		public UltraTab Add(string key, string text)
		{
			UltraTabPageControl page = new UltraTabPageControl();
			UltraTab tab = new UltraTab { Key = key, Text = text, TabPage = page };
			AddRange(new[] { tab });
			return tab;
		}

		public IEnumerator<UltraTab> GetEnumerator() => _tabs.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public partial class UltraTabControl : TabControl, ISupportInitialize
	{
		public UltraTabControl()
		{
			Tabs = new UltraTabsCollection(this);
		}

		public UltraTabsCollection Tabs { get; }
		/// <summary>
		/// AllowTabClosing and the style and appearance settings below are only stored in this
		/// stub; tabs look and behave as a plain Windows Forms TabControl, unlike Infragistics,
		/// which draws them by these settings.
		/// </summary>
		public bool AllowTabClosing { get; set; }
		public UltraTabSharedControlsPage SharedControlsPage { get; set; }
		public UltraTabControlStyle Style { get; set; }
		public ViewStyle ViewStyle { get; set; }
		public DefaultableBoolean UseHotTracking { get; set; }
		public Appearance HotTrackAppearance { get; set; }
		public Appearance Appearance { get; set; }

		public TabPage SelectedTabPage
		{
			get { return base.SelectedTab; }
			set { base.SelectedTab = value; }
		}

		public new UltraTab SelectedTab
		{
			get { return (base.SelectedTab as UltraTabPageControl)?.Tab; }
			set { if (value != null) value.Selected = true; }
		}

		public UltraTab ActiveTab
		{
			get { return SelectedTab; }
			set { SelectedTab = value; }
		}

		public void BeginInit() { }

		public void EndInit() => ShowTabs();

		/// <summary>Shows the pages of the visible tabs, in tab order (the shared-controls page is not a tab).</summary>
		internal void ShowTabs()
		{
			TabPage selected = base.SelectedTab;
			List<TabPage> pages = Tabs.Where(t => t.Visible && t.TabPage != null).Select(t => (TabPage)t.TabPage).ToList();
			if (TabPages.Cast<TabPage>().SequenceEqual(pages))
				return;
			SuspendLayout();
			TabPages.Clear();
			foreach (TabPage page in pages)
				TabPages.Add(page);
			if (selected != null && pages.Contains(selected))
				base.SelectedTab = selected;
			ResumeLayout();
		}
	}
}
