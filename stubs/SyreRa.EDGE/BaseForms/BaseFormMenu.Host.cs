// Stand-in for the host's base of menu-driven tab forms (SyreRa.EDGE.BaseForms.Forms.BaseFormMenu) and its command
// interfaces (SyreRa.EDGE.BaseForms.Interfaces.ICustom*): a ribbon of the standard commands over a fill panel; a
// command goes to the form's ICustom* member unless the form asked for the StandardMenuActionExecuted event instead;
// tools the form adds raise CustomMenuActionExecuted. The static helpers are the host's EDD, window, attachment and
// signature commands.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.BaseForms.Interfaces;

namespace SyreRa.EDGE.BaseForms.Interfaces
{
	/// <summary>The commands of a menu-driven form; the ICustom*Form interfaces group them.</summary>
	public partial interface ICustomForm
	{
		bool LoadEDD();
		bool SaveEDD();
		bool Config();
		void MaxRestore();
		void Print();
		void AutoFill();
		void ToggleView(Enums.DataDisplayMode displayMode);
		void ColumnChooser();
		void ExcelCopy();
		void ExcelPaste();
		void ExcelUndo();
		void Filter();
		void RowCopyPaste();
		void RowCopyPasteLocation();
		void SelectAll();
		void SelectInvert();
		void SelectNone();
		void RefreshAll();
		void RefreshSelected();
		void AttachFile();
		void AttachVoice();
		void AttachSketch();
		void Sign();
		void DeleteSignatures();
		bool SelectRecord();
		bool FirstRecord();
		bool NextRecord();
		bool PrevRecord();
		bool LastRecord();
		bool SelectLocation();
		bool AddRecord();
		bool DelRecord();
	}

	public partial interface ICustomFileForm : ICustomForm { }
	public partial interface ICustomGridForm : ICustomForm { }
	public partial interface ICustomViewForm : ICustomForm { }
	public partial interface ICustomAttachmentsForm : ICustomForm { }
	public partial interface ICustomNavigateForm : ICustomForm { }
	public partial interface ICustomEditForm : ICustomForm { }
}

namespace SyreRa.EDGE.BaseForms.Forms
{
	public delegate void CustomMenuActionExecutedEventHandler(object sender, ToolBase tool);

	public delegate void StandardMenuActionExecutedEventHandler(object sender, BaseFormMenu.MenuActions action);

	public partial class BaseFormMenu : Form
	{
		public enum MenuActions
		{
			LoadEDD,
			SaveEDD,
			MaxRestore,
			Print,
			NextDataMode,
			PreviousDataMode,
			ToggleView,
			toolViewForms,
			toolViewText,
			ColumnChooser,
			Filter,
			AutoFill,
			ExcelCopy,
			ExcelPaste,
			ExcelUndo,
			RowCopyPaste,
			toolRowCopyPasteLocation,
			SelectAll,
			SelectInvert,
			SelectNone,
			RefreshAll,
			RefreshSelected,
			AttachFiles,
			AttachVoice,
			AttachSketch,
			Sign,
			DeleteSignatures,
			SelectLocation,
			AddRecord,
			DelRecord
		}

		private readonly HashSet<MenuActions> _raiseEventFor = new HashSet<MenuActions>();
		private readonly RibbonTab _ribbonTab = new RibbonTab("Form") { Caption = "Form" };
		private readonly LabelTool _messageTool = new LabelTool("MessageInfo");
		private readonly ButtonTool _liteTool = new ButtonTool("LiteAddItemsToExport");

		protected UltraPanel BaseFormMenu_Fill_Panel;
		protected UltraToolbarsManager ToolBarManager;
		protected UltraToolbarsDockArea _BaseForm_Toolbars_Dock_Area_Top;
		protected UltraToolbarsDockArea _BaseForm_Toolbars_Dock_Area_Bottom;
		protected UltraToolbarsDockArea _BaseForm_Toolbars_Dock_Area_Left;
		protected UltraToolbarsDockArea _BaseForm_Toolbars_Dock_Area_Right;
		protected HelpProvider helpProvider;
		protected ToolBase FileTool;

		public event CustomMenuActionExecutedEventHandler CustomMenuActionExecuted;
		public event StandardMenuActionExecutedEventHandler StandardMenuActionExecuted;

		public BaseFormMenu()
		{
			helpProvider = new HelpProvider();
			BaseFormMenu_Fill_Panel = new UltraPanel { Dock = DockStyle.Fill };
			ToolBarManager = new UltraToolbarsManager { DockWithinContainer = this };
			ToolBarManager.BeginInit();
			_BaseForm_Toolbars_Dock_Area_Top = new UltraToolbarsDockArea { DockedPosition = DockedPosition.Top };
			_BaseForm_Toolbars_Dock_Area_Bottom = new UltraToolbarsDockArea { DockedPosition = DockedPosition.Bottom };
			_BaseForm_Toolbars_Dock_Area_Left = new UltraToolbarsDockArea { DockedPosition = DockedPosition.Left };
			_BaseForm_Toolbars_Dock_Area_Right = new UltraToolbarsDockArea { DockedPosition = DockedPosition.Right };
			Controls.Add(BaseFormMenu_Fill_Panel);
			foreach (UltraToolbarsDockArea area in new[] { _BaseForm_Toolbars_Dock_Area_Left, _BaseForm_Toolbars_Dock_Area_Right, _BaseForm_Toolbars_Dock_Area_Bottom, _BaseForm_Toolbars_Dock_Area_Top })
			{
				Controls.Add(area);
				area.ToolbarsManager = ToolBarManager;
			}
			FileTool = new PopupMenuTool("File") { };
			FileTool.SharedPropsInternal.Caption = "File";
			ToolBarManager.Tools.Add(FileTool);
			RibbonGroup standard = new RibbonGroup("Standard") { Caption = "Form" };
			foreach (MenuActions action in Enum.GetValues(typeof(MenuActions)))
			{
				ButtonTool tool = new ButtonTool(action.ToString());
				tool.SharedPropsInternal.Caption = action.ToString();
				ToolBarManager.Tools.Add(tool);
				standard.Tools.Add(tool);
			}
			_messageTool.SharedPropsInternal.Caption = string.Empty;
			_liteTool.SharedPropsInternal.Caption = "Add to Lite export";
			_liteTool.SharedPropsInternal.Visible = false;
			ToolBarManager.Tools.AddRange(new ToolBase[] { _messageTool, _liteTool });
			RibbonGroup lite = new RibbonGroup("Lite") { Caption = "Lite" };
			lite.Tools.AddRange(new ToolBase[] { _liteTool, _messageTool });
			_ribbonTab.Groups.AddRange(new[] { standard, lite });
			ToolBarManager.Ribbon.NonInheritedRibbonTabs.Add(_ribbonTab);
			ToolBarManager.Ribbon.Visible = true;
			ToolBarManager.ToolClick += ToolBarManager_ToolClick;
		}

		private void ToolBarManager_ToolClick(object sender, ToolClickEventArgs e)
		{
			MenuActions action;
			if (e.Tool == _liteTool)
				(this as SyreRa.EDGE.Forms.ITabExporterLite)?.Handler_Form_LiteToolbar_AddItemsToExport(this);
			else if (Enum.TryParse(e.Tool.Key, out action) && ToolBarManager.Tools.Exists(e.Tool.Key) && !(e.Tool is StateButtonTool))
				Execute(action);
			else
				CustomMenuActionExecuted?.Invoke(this, e.Tool);
		}

		/// <summary>Runs a standard command: the event when the form asked for it, else the form's ICustom* member.</summary>
		public void Execute(MenuActions action)
		{
			if (_raiseEventFor.Contains(action))
			{
				StandardMenuActionExecuted?.Invoke(this, action);
				return;
			}
			ICustomForm form = this as ICustomForm;
			if (form == null)
				return;
			switch (action)
			{
				case MenuActions.LoadEDD: form.LoadEDD(); break;
				case MenuActions.SaveEDD: form.SaveEDD(); break;
				case MenuActions.MaxRestore: form.MaxRestore(); break;
				case MenuActions.Print: form.Print(); break;
				case MenuActions.ToggleView: form.ToggleView(Enums.DataDisplayMode.Transpose); break;
				case MenuActions.toolViewForms: form.ToggleView(Enums.DataDisplayMode.Transpose); break;
				case MenuActions.toolViewText: form.ToggleView(Enums.DataDisplayMode.Normal); break;
				case MenuActions.ColumnChooser: form.ColumnChooser(); break;
				case MenuActions.Filter: form.Filter(); break;
				case MenuActions.AutoFill: form.AutoFill(); break;
				case MenuActions.ExcelCopy: form.ExcelCopy(); break;
				case MenuActions.ExcelPaste: form.ExcelPaste(); break;
				case MenuActions.ExcelUndo: form.ExcelUndo(); break;
				case MenuActions.RowCopyPaste: form.RowCopyPaste(); break;
				case MenuActions.toolRowCopyPasteLocation: form.RowCopyPasteLocation(); break;
				case MenuActions.SelectAll: form.SelectAll(); break;
				case MenuActions.SelectInvert: form.SelectInvert(); break;
				case MenuActions.SelectNone: form.SelectNone(); break;
				case MenuActions.RefreshAll: form.RefreshAll(); break;
				case MenuActions.RefreshSelected: form.RefreshSelected(); break;
				case MenuActions.AttachFiles: form.AttachFile(); break;
				case MenuActions.AttachVoice: form.AttachVoice(); break;
				case MenuActions.AttachSketch: form.AttachSketch(); break;
				case MenuActions.Sign: form.Sign(); break;
				case MenuActions.DeleteSignatures: form.DeleteSignatures(); break;
				case MenuActions.SelectLocation: form.SelectLocation(); break;
				case MenuActions.AddRecord: form.AddRecord(); break;
				case MenuActions.DelRecord: form.DelRecord(); break;
				case MenuActions.NextDataMode: form.NextRecord(); break;
				case MenuActions.PreviousDataMode: form.PrevRecord(); break;
			}
		}

		/// <summary>Adds a tool of the form to a ribbon group (created when missing).</summary>
		public void AddTool(ToolBase tool, string group)
		{
			ToolBarManager.Tools.Add(tool);
			RibbonGroup ribbonGroup = _ribbonTab.Groups.Exists(group) ? _ribbonTab.Groups[group] : _ribbonTab.Groups.Add(group);
			ribbonGroup.Tools.Add(tool);
			ToolBarManager.EndInit();
		}

		public void HideTool(MenuActions action)
		{
			ToolBarManager.Tools[action.ToString()].SharedPropsInternal.Visible = false;
			ToolBarManager.EndInit();
		}

		public void RaiseEventFor(MenuActions action) => _raiseEventFor.Add(action);

		/// <summary>Shows or hides the Lite export tools.</summary>
		public void SetToolbarVisibility(bool visible)
		{
			_liteTool.SharedPropsInternal.Visible = visible;
			_messageTool.SharedPropsInternal.Visible = visible;
			ToolBarManager.EndInit();
		}

		public void SetToolbarMessageInfo(string message)
		{
			_messageTool.SharedPropsInternal.Caption = message;
			ToolBarManager.EndInit();
		}

		public virtual void UpdateMenu()
		{
		}
	}
}
