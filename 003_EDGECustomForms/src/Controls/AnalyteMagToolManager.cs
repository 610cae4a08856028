/*
 * Builds and drives an Infragistics toolbar menu that shows or hides result columns of a
 * DataTableProxyMulti by method analyte group. The menu has one submenu per group and per member
 * analyte, and there can also be toolbar shortcut buttons per group. Each tool key carries its
 * meaning as the menu key, group code, action and an optional second action joined by the
 * delimiter, and ToolClicked splits the key apart again to choose the result-table call.
 * SetupAnalyteMagMenu must run first, since it stores the manager, toolbar and format that the
 * other instance methods read. After every change UpdateListOfSelectedAnalytes reads visibility
 * back to set check marks, and SaveAnalyte and RestoreAnalyte keep checked entries in the form's
 * tab settings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using Infragistics.Win.UltraWinToolbars;

namespace EDGE.CustomForms.Controls
{
	public class AnalyteMagToolManager
	{
		/// <summary>
		/// Returns the group codes that get toolbar shortcut buttons in CreateShortcutButtons; a
		/// null list adds none.
		/// </summary>
		public delegate List<string> MagShorcut();
		/// <summary>
		/// Default separator inside tool keys and inside each saved entry; SaveAnalyte and
		/// RestoreAnalyte always split and join with this constant, not with an instance's
		/// delimiter.
		/// </summary>
		private const string DELIM_PROP = "└";
		/// <summary>
		/// Separates saved entries, e.g. two checked analytes give "G1└A|G1└B".
		/// </summary>
		private const string DELIM_LIST = "|";

		private const string KEY_EQUIPMENT = "equipment";
		private const string KEY_UNIT = "unit";
		private const string KEY_DEFAULT = "Default";
		/// <summary>
		/// Prefix of shortcut tool keys; the remainder of the key is the group code, e.g.
		/// "shortcut_G1".
		/// </summary>
		private const string KEY_SHORTCUT = "shortcut_";
		private const string KEY_SHOW = "show";
		private const string KEY_HIDE = "hide";
		private const string KEY_ALL = "all";

		private const string TABLE_MAG_MEMBER = "rt_mth_anl_group_member";
		private const string TABLE_ANALYTE = "rt_analyte";

		private const string FIELD_MAG_CODE = "method_analyte_group_code";
		private const string FIELD_CAS_RN = "cas_rn";
		private const string FIELD_CHEMICAL_NAME = "chemical_name";
		private const string FIELD_SHORT_NAME = "anl_short_name";

		private DataTableProxyMulti _resultTable;
		private UltraToolbarsManager _ultraToolbarsManager;
		private UltraToolbar _toolbar;
		private SyreRa.EDGE.Format _format;

		/// <summary>
		/// Field name passed to the result-table calls made from menu clicks, the check-mark
		/// refresh and RestoreAnalyte.
		/// </summary>
		private string _fieldName_FieldParameter = FIELD_CAS_RN;
		/// <summary>
		/// Key of the root popup and prefix of every menu tool key; it must not contain the
		/// delimiter, or the split indices used by ToolClicked and UpdateListOfSelectedAnalytes
		/// would shift.
		/// </summary>
		private string _keyMenu = "mag.menu";
		private string _delimProp = DELIM_PROP;

		public AnalyteMagToolManager(DataTableProxyMulti resultTable)
		{
			this._resultTable = resultTable;
		}

		public AnalyteMagToolManager(string fieldName_FieldParameter, string keyMenu, string delimProp, DataTableProxyMulti resultTable)
			: this(resultTable)
		{
			this._fieldName_FieldParameter = fieldName_FieldParameter;
			this._keyMenu = keyMenu;
			// A null or empty delimiter keeps the default; the key and field name are stored as
			// given.
			if (!String.IsNullOrEmpty(delimProp))
			{
				this._delimProp = delimProp;
			}
		}

		/// <summary>
		/// Stores the manager, toolbar and format for later calls, hooks ToolClicked and, if the
		/// root popup exists, enables it and builds it only when the groups table is present, then
		/// rebuilds the shortcut buttons.
		/// </summary>
		public void SetupAnalyteMagMenu(String analyteGroupsTableKey, String analyteGroupMembersTableKey, SyreRa.EDGE.Format format, UltraToolbarsManager ultraToolbarsManager, UltraToolbar toolbar, MagShorcut magShortcutMethod)
		{
			this._ultraToolbarsManager = ultraToolbarsManager;
			this._toolbar = toolbar;
			this._format = format;

			ultraToolbarsManager.ToolClick += ToolClicked;

			// Nothing is built unless the root popup key is already registered with the manager.
			if (this._ultraToolbarsManager != null && this._ultraToolbarsManager.Tools.Exists(this._keyMenu))
			{
				if (format.Rvf.Tables.Contains(analyteGroupsTableKey))
				{
					ultraToolbarsManager.Tools[this._keyMenu].SharedProps.Enabled = true;

					SetupMenuChooser(ultraToolbarsManager, format.Rvf, analyteGroupsTableKey, analyteGroupMembersTableKey);
				}
				else
				{
					ultraToolbarsManager.Tools[this._keyMenu].SharedProps.Enabled = false;
				}

				if (toolbar != null)
				{
					CreateShortcutButtons(format.Rvf.Tables[analyteGroupsTableKey], ultraToolbarsManager, toolbar, magShortcutMethod);
				}
			}

		}

		/// <summary>
		/// Sets each menu state button's check from IsVisibleResultColumn, bolds every popup level
		/// that has a checked button beneath it, and mirrors each group's result onto its shortcut
		/// button.
		/// </summary>
		public void UpdateListOfSelectedAnalytes()
		{
			if (this._ultraToolbarsManager != null && this._ultraToolbarsManager.Tools.Exists(_keyMenu))
			{
				// Suppresses toolbar events while Checked is set programmatically, so these
				// changes do not call back into ToolClicked; they are enabled again at the end.
				this._ultraToolbarsManager.EventManager.AllEventsEnabled = false;
				PopupMenuTool magPopupMenu = this._ultraToolbarsManager.Tools[this._keyMenu] as PopupMenuTool;
				if (magPopupMenu != null)
				{
					foreach (PopupMenuTool magTool in magPopupMenu.Tools.OfType<PopupMenuTool>())
					{
						bool anySelected = false;
						foreach (PopupMenuTool magTool2 in magTool.Tools.OfType<PopupMenuTool>())
						{
							if (magTool2 != null)
							{
								bool anySelected2 = false;
								foreach (StateButtonTool magTool3 in magTool2.Tools.OfType<StateButtonTool>())
								{
									if (magTool3 != null)
									{
										// Parses keys like those built in SetupMagAnalytesButtons:
										// "mag.menu└G1└A└unit" gives group "G1" and action
										// "A[unit]", while "mag.menu└G1└A" gives action "A".
										string[] nameParts = magTool3.Key.Split(new string[] { this._delimProp }, StringSplitOptions.None);
										string methodAnalyteGroupCode = nameParts[1];
										string actionName = nameParts[2];
										string actionName2 = null;
										if (nameParts.Length > 3)
										{
											actionName2 = nameParts[3];
											actionName = String.Format("{0}[{1}]", actionName, actionName2);
										}

										magTool3.Checked = this._resultTable.IsVisibleResultColumn(methodAnalyteGroupCode, this._fieldName_FieldParameter, actionName);
										magTool3.SharedProps.AppearancesSmall.Appearance.FontData.Bold = magTool3.Checked ? Infragistics.Win.DefaultableBoolean.True : Infragistics.Win.DefaultableBoolean.False;

										anySelected2 |= magTool3.Checked;
										anySelected |= magTool3.Checked;
									}

								}
								magTool2.SharedProps.AppearancesSmall.Appearance.FontData.Bold = anySelected2 ? Infragistics.Win.DefaultableBoolean.True : Infragistics.Win.DefaultableBoolean.False;
							}

						}
						magTool.SharedProps.AppearancesSmall.Appearance.FontData.Bold = anySelected ? Infragistics.Win.DefaultableBoolean.True : Infragistics.Win.DefaultableBoolean.False;

						string[] nameArray = magTool.Key.Split(new string[] { this._delimProp }, StringSplitOptions.None);

						// Only group popups, whose key is the menu key plus one group code, map to
						// a shortcut; "mag.menu└G1" updates "shortcut_G1".
						if (nameArray.Count() == 2)
						{
							UpdateSelectedShortcutButtons(nameArray[1], anySelected);
						}

					}
				}
				this._ultraToolbarsManager.EventManager.AllEventsEnabled = true;
			}
		}

		/// <summary>
		/// Removes all old shortcut instances from the toolbar, then adds one state button per
		/// listed group code found in the groups table, in list order.
		/// </summary>
		private void CreateShortcutButtons(DataTable magTable, UltraToolbarsManager ultraToolbarsManager, UltraToolbar toolbar, MagShorcut magShortcutMethod)
		{
			if (ultraToolbarsManager != null && toolbar != null && this._format != null && magShortcutMethod != null)
			{
				List<string> usedMag = magShortcutMethod();

				// Iterates a copied list so tools can be removed from the toolbar during the loop.
				foreach (ToolBase toolbarItem in toolbar.Tools.Cast<ToolBase>().ToList())
				{
					if (toolbarItem.Key.StartsWith(KEY_SHORTCUT))
					{
						toolbar.Tools.Remove(toolbarItem);
					}
				}

				if (usedMag != null)
				{
					Boolean isFirst = true;
					foreach (string magName in usedMag)
					{
						// Quotes in the code are doubled for the DataTable filter syntax, and when
						// a group_type column exists only groups whose type contains "field"
						// qualify, matching the menu built in SetupMenuChooser.
						if (magTable != null && magTable.Select(String.Format(magTable.Columns.Contains("group_type") ? "{0} = '{1}' and group_type like '%field%'" : "{0} = '{1}'", FIELD_MAG_CODE, magName.Replace("'", "''"))).Length > 0)
						{
							String toolName = KEY_SHORTCUT + magName;
							StateButtonTool tool;
							// A button registered by an earlier call is reused, so repeated setup
							// only re-adds its toolbar instance.
							if (!ultraToolbarsManager.Tools.Exists(toolName))
							{
								tool = new StateButtonTool(toolName);
								tool.SharedProps.Caption = magName;

								ultraToolbarsManager.Tools.Add(tool );
							}
							else
							{
								tool = ultraToolbarsManager.Tools[toolName] as StateButtonTool;
							}

							toolbar.Tools.AddTool(toolName);
							if (tool.SharedPropsInternal != null)
							{
								tool.SharedPropsInternal.DisplayStyle = ToolDisplayStyle.ImageAndText;
							}
							if (tool.InstanceProps != null)
							{
								// Only the first added shortcut starts a new group, which places a
								// separator before the set.
								tool.InstanceProps.IsFirstInGroup = isFirst;
							}

							if (isFirst)
							{
								isFirst = false;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Checks or unchecks the shortcut for one group; groups without a shortcut on the stored
		/// toolbar are ignored.
		/// </summary>
		private void UpdateSelectedShortcutButtons(String mag, Boolean visiable)
		{
			if (this._toolbar != null)
			{
				String toolName = KEY_SHORTCUT + mag;
				if (this._toolbar.Tools.Exists(toolName) && this._toolbar.Tools[toolName] is StateButtonTool)
				{
					(this._toolbar.Tools[toolName] as StateButtonTool).Checked = visiable;
				}
			}
		}

		/// <summary>
		/// Rebuilds the root popup's contents: the show-all and hide-all buttons, then one submenu
		/// for each qualifying group that has member rows.
		/// </summary>
		private void SetupMenuChooser(UltraToolbarsManager ultraToolbarsManager, SyreRa.EDP.EddPackage rvf, string analyteGroupsTableKey, String analyteGroupMembersTableKey)
		{
			if (ultraToolbarsManager.Tools.Exists(this._keyMenu))
			{
				PopupMenuTool toolMagGroups = ultraToolbarsManager.Tools[this._keyMenu] as PopupMenuTool;

				if (toolMagGroups != null)
				{
					// Clears only the instances in this popup; tools already registered with the
					// manager stay registered.
					toolMagGroups.Tools.Clear();

					String groupAll = this._keyMenu + this._delimProp + KEY_ALL;
					String groupAllShow = groupAll + _delimProp + Boolean.TrueString;
					String groupAllHide = groupAll + _delimProp + Boolean.FalseString; ;

					// New tool objects are built on every call but registered only when the key is
					// absent; the instance is added to the popup either way.
					ButtonTool toolAllLabShow = new ButtonTool(groupAllShow);
					toolAllLabShow.SharedProps.Caption = "Show All Groups";
					if (!ultraToolbarsManager.Tools.Exists(groupAllShow))
					{
						ultraToolbarsManager.Tools.Add(toolAllLabShow);
					}
					toolMagGroups.Tools.AddTool(groupAllShow);

					ButtonTool toolAllLabHide = new ButtonTool(groupAllHide);
					toolAllLabHide.SharedProps.Caption = "Hide All Groups";
					if (!ultraToolbarsManager.Tools.Exists(groupAllHide))
					{
						ultraToolbarsManager.Tools.Add(toolAllLabHide);
					}
					toolMagGroups.Tools.AddTool(groupAllHide);

					DataRow[] dataRows = null;
					// With a group_type column, only groups whose type contains "field" get a
					// submenu; without it every row does.
					if (rvf.Tables[analyteGroupsTableKey].Columns.Contains("group_type"))
					{
						dataRows =  rvf.Tables[analyteGroupsTableKey].Select("group_type like '%field%'");
					}
					else
					{
						dataRows =  rvf.Tables[analyteGroupsTableKey].Select();
					}

					foreach (DataRow magRow in dataRows)
					{
						String magName = magRow[FIELD_MAG_CODE].ToString();
						String groupLab = this._keyMenu + this._delimProp + magName;
						

						// Groups with no row in the members table get no submenu.
						if (rvf.Tables[analyteGroupMembersTableKey].Select(String.Format("{0} = '{1}'", FIELD_MAG_CODE, magName.Replace("'", "''"))).Length > 0)
						{
							// A group popup from an earlier call is re-added with the submenu it
							// had then; its defaults and analytes are not rebuilt.
							if (!ultraToolbarsManager.Tools.Exists(groupLab))
							{
								PopupMenuTool magTool = new PopupMenuTool(groupLab);
								magTool.SharedProps.Caption = magName;
								ultraToolbarsManager.Tools.Add(magTool );
								toolMagGroups.Tools.AddTool(groupLab);

								SetupMagDefaultMenuButtons(ultraToolbarsManager, magTool);
								SetupMagAnalytesButtons(ultraToolbarsManager, magTool, rvf, magName);
							}
							else
							{
								toolMagGroups.Tools.AddTool(groupLab);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Adds Show and Hide submenus, each with buttons for all analyte, equipment and unit
		/// columns. This is called only for a newly created group popup, so the keys below are not
		/// yet registered.
		/// </summary>
		private void SetupMagDefaultMenuButtons(UltraToolbarsManager ultraToolbarsManager, PopupMenuTool toolMag)
		{
			//Show Buttons
			PopupMenuTool toolMagShow = new PopupMenuTool(toolMag.Key + this._delimProp +  KEY_SHOW);
			toolMagShow.SharedProps.Caption = "Show";
			ultraToolbarsManager.Tools.Add(toolMagShow);
			toolMag.Tools.AddTool(toolMagShow.Key);

			//Show All Analyte Button
			StateButtonTool toolShowAnalytes = new StateButtonTool(toolMag.Key + this._delimProp + Boolean.TrueString );
			toolShowAnalytes.SharedProps.Caption = "All Analyte Columns";
			toolShowAnalytes.Checked = false;
			ultraToolbarsManager.Tools.Add(toolShowAnalytes);
			toolMagShow.Tools.AddTool(toolShowAnalytes.Key);

			//Show All Equipment Button
			StateButtonTool toolShowEquipments = new StateButtonTool(toolShowAnalytes.Key + this._delimProp + KEY_EQUIPMENT);
			toolShowEquipments.SharedProps.Caption = "All Equipment Columns";
			toolShowEquipments.Checked = false;
			ultraToolbarsManager.Tools.Add(toolShowEquipments);
			toolMagShow.Tools.AddTool(toolShowEquipments.Key);

			//Show All Units Button
			StateButtonTool toolShowUnits = new StateButtonTool(toolShowAnalytes.Key + this._delimProp + KEY_UNIT);
			toolShowUnits.SharedProps.Caption = "All Unit Columns";
			toolShowUnits.Checked = false;
			ultraToolbarsManager.Tools.Add(toolShowUnits);
			toolMagShow.Tools.AddTool(toolShowUnits.Key);

			//Hide Buttons
			PopupMenuTool toolMagHide = new PopupMenuTool(toolMag.Key + this._delimProp + KEY_HIDE);
			toolMagHide.SharedProps.Caption = "Hide";
			ultraToolbarsManager.Tools.Add(toolMagHide);
			toolMag.Tools.AddTool(toolMagHide.Key);

			//Hide All Analyte Button
			StateButtonTool toolHideAnalytes = new StateButtonTool(toolMag.Key + this._delimProp + Boolean.FalseString );
			toolHideAnalytes.SharedProps.Caption = "All Analyte Columns";
			toolHideAnalytes.Checked = false;
			ultraToolbarsManager.Tools.Add(toolHideAnalytes);
			toolMagHide.Tools.AddTool(toolHideAnalytes.Key);

			//Hide All Equipment Button
			StateButtonTool toolHideEquipments = new StateButtonTool(toolHideAnalytes.Key + this._delimProp + KEY_EQUIPMENT);
			toolHideEquipments.SharedProps.Caption = "All Equipment Columns";
			toolHideEquipments.Checked = false;
			ultraToolbarsManager.Tools.Add(toolHideEquipments);
			toolMagHide.Tools.AddTool(toolHideEquipments.Key);

			//Hide All Units Button
			StateButtonTool toolHideUnits = new StateButtonTool(toolHideAnalytes.Key + this._delimProp + KEY_UNIT);
			toolHideUnits.SharedProps.Caption = "All Unit Columns";
			toolHideUnits.Checked = false;
			ultraToolbarsManager.Tools.Add(toolHideUnits);
			toolMagHide.Tools.AddTool(toolHideUnits.Key);
		}

		/// <summary>
		/// Adds one popup per member analyte of the group, holding Visible, Equipment and Unit
		/// state buttons.
		/// </summary>
		private void SetupMagAnalytesButtons(UltraToolbarsManager ultraToolbarsManager, PopupMenuTool toolMag, SyreRa.EDP.EddPackage rvf, String magName)
		{
			// Members are read from the fixed rt_mth_anl_group_member table, filtered by group
			// code.
			foreach (DataRow magMemberRow in rvf.Tables[TABLE_MAG_MEMBER].Select(String.Format("{0} = '{1}'", FIELD_MAG_CODE, magName.Replace("'", "''"))))
			{
				// Any failure for a member row skips only that analyte and continues with the next
				// row.
				try
				{
					String analyte = magMemberRow[FIELD_CAS_RN].ToString();
					String analyteName = GetAnalyteName(rvf, magMemberRow);
					String group = toolMag.Key + this._delimProp + analyte;

					// An analyte already added for this group is skipped, so duplicate member rows
					// give one entry.
					if (!ultraToolbarsManager.Tools.Exists(group))
					{

						// The popup key ends in "show", while the Visible button key is the group
						// key alone, e.g. "mag.menu└G1└A".
						PopupMenuTool toolOuter = new PopupMenuTool(group + this._delimProp +  KEY_SHOW);
						toolOuter.SharedProps.Caption = analyteName;
						toolOuter.Checked = false;
						ultraToolbarsManager.Tools.Add(toolOuter);
						toolMag.Tools.AddTool(toolOuter.Key);

						StateButtonTool toolAnalyte = new StateButtonTool(group);
						toolAnalyte.SharedProps.Caption = "Visible";
						toolAnalyte.Checked = false;
						ultraToolbarsManager.Tools.Add(toolAnalyte);
						toolOuter.Tools.AddTool(toolAnalyte.Key);

						StateButtonTool toolEquipment = new StateButtonTool(group + this._delimProp + KEY_EQUIPMENT);
						toolEquipment.SharedProps.Caption = "Equipment";
						toolEquipment.Checked = false;
						ultraToolbarsManager.Tools.Add(toolEquipment);
						toolOuter.Tools.AddTool(toolEquipment.Key);

						StateButtonTool toolUnit = new StateButtonTool(group + this._delimProp + KEY_UNIT);
						toolUnit.SharedProps.Caption = "Unit";
						toolUnit.Checked = false;
						ultraToolbarsManager.Tools.Add(toolUnit);
						toolOuter.Tools.AddTool(toolUnit.Key);
					}
				}
				catch (Exception)
				{
				}
			}
		}

		/// <summary>
		/// Chooses the caption in this order: the short name from rt_analyte, the member row's
		/// chemical name, the chemical name from rt_analyte, and finally the CAS number. For
		/// example, with no short name and an empty member chemical name, the rt_analyte chemical
		/// name is used.
		/// </summary>
		private String GetAnalyteName(SyreRa.EDP.EddPackage rvf, DataRow datarow)
		{
			String analyteName = datarow[FIELD_CAS_RN].ToString();

			DataRow analyteRow = null;
			if (rvf.Tables.Contains(TABLE_ANALYTE))
			{
				analyteRow = rvf.Tables[TABLE_ANALYTE].Select(String.Format("{0} = '{1}'", FIELD_CAS_RN, analyteName.Replace("'", "''"))).FirstOrDefault();
			}

			if (analyteRow != null && analyteRow.Table.Columns.Contains(FIELD_SHORT_NAME) && !analyteRow.IsNull(FIELD_SHORT_NAME) && !String.IsNullOrEmpty(analyteRow[FIELD_SHORT_NAME].ToString()))
			{
				analyteName = analyteRow[FIELD_SHORT_NAME].ToString();
			}
			else if (datarow.Table.Columns.Contains(FIELD_CHEMICAL_NAME) && !datarow.IsNull(FIELD_CHEMICAL_NAME) && !String.IsNullOrEmpty(datarow[FIELD_CHEMICAL_NAME].ToString()))
			{
				analyteName = datarow[FIELD_CHEMICAL_NAME].ToString();
			}
			else if (analyteRow != null && analyteRow.Table.Columns.Contains(FIELD_CHEMICAL_NAME) && !analyteRow.IsNull(FIELD_CHEMICAL_NAME) && !String.IsNullOrEmpty(analyteRow[FIELD_CHEMICAL_NAME].ToString()))
			{
				analyteName = analyteRow[FIELD_CHEMICAL_NAME].ToString();
			}

			return analyteName;
		}

		/// <summary>
		/// Decodes the clicked key and applies it to the result table, then refreshes check marks
		/// and detail rows. A menu key with only two parts, such as a group popup, is ignored.
		/// </summary>
		private void ToolClicked(object sender, ToolClickEventArgs e)
		{
			if (e.Tool.Key.StartsWith(this._keyMenu))
			{
				String[] nameArray = e.Tool.Key.Split(new string[] { this._delimProp }, StringSplitOptions.None);

				if (nameArray.Length > 2)
				{
					String groupName = nameArray[1];
					String actionName = null;
					String actionName2 = null;
					Boolean bChecked = false;

					// A literal "True" or "False" at index 2 marks a group-level default button
					// and gives the show or hide state directly; any other value is an analyte
					// action whose state comes from the clicked state button, and is false
					// otherwise.
					if (!Boolean.TryParse(nameArray[2], out bChecked))
					{
						actionName = nameArray[2];

						StateButtonTool tool = e.Tool as StateButtonTool;
						if (tool != null)
						{
							bChecked = tool.Checked;
						}
					}

					if (nameArray.Length > 3)
					{
						actionName2 = nameArray[3];
					}

					if (actionName != null)
					{
						// For "G1└A└unit" the analyte is set first with action "A" and then with
						// "A[unit]", both to the same state.
						if (actionName2 != null)
						{
							
							this._resultTable.ShowResultIndividual(groupName, this._fieldName_FieldParameter, actionName, bChecked);
							
							actionName = String.Format("{0}[{1}]", actionName, actionName2);
						}

						this._resultTable.ShowResultIndividual(groupName, this._fieldName_FieldParameter, actionName, bChecked);
					}
					else
					{
						if (groupName.Equals(KEY_ALL))
						{
							this._resultTable.ShowAllResultGroups(bChecked);
						}
						else
						{
							const String ANALYTE_PREFIX = KEY_DEFAULT;

							// "True└equipment" shows the equipment columns and then also the
							// Default ones, "False" hides with a null action, and "False└unit"
							// hides only the unit columns.
							if (actionName2 != null)
							{
								this._resultTable.ShowResultGroup(groupName, this._fieldName_FieldParameter, bChecked, actionName2);
							}
							else
							{
								if (!bChecked && actionName2 == null)
								{
									this._resultTable.ShowResultGroup(groupName, this._fieldName_FieldParameter, bChecked, (string)null);
								}
							}

							// Any checked group-level show also shows the Default columns, after
							// any equipment or unit call above.
							if (bChecked)
							{
								this._resultTable.ShowResultGroup(groupName, this._fieldName_FieldParameter, bChecked, ANALYTE_PREFIX);
							}

						}

					}

					UpdateListOfSelectedAnalytes();

					this._resultTable.ShowHideDetailRows();
				}
			}
			else if(e.Tool.Key.StartsWith(KEY_SHORTCUT) && e.Tool is StateButtonTool)
			{
				StateButtonTool shortcutTool = e.Tool as StateButtonTool;
				string mag = e.Tool.Key.Substring(KEY_SHORTCUT.Length);

				if (shortcutTool.Checked)
				{
					this._resultTable.ShowResultGroup(mag, FIELD_CAS_RN, shortcutTool.Checked, KEY_DEFAULT);
				}
				else
				{
					this._resultTable.ShowResultGroup(mag, FIELD_CAS_RN, shortcutTool.Checked, (string)null);
				}

				UpdateListOfSelectedAnalytes();

				this._resultTable.ShowHideDetailRows();
			}

		}

		/// <summary>
		/// Saves each checked third-level button as its group code and action, joined as
		/// "G1└A|G1└B", under the given settings key.
		/// </summary>
		public static void SaveAnalyte(ITabForm form, PopupMenuTool analytePopupMenu, String settingsKey)
		{
			StringBuilder analytes = new StringBuilder();
			String analyteList;

			foreach (ToolBase mainTool in analytePopupMenu.Tools)
			{
				PopupMenuTool mainTool2 = null;
				mainTool2 = mainTool as PopupMenuTool;
				if (mainTool2 != null)
				{
					foreach (ToolBase subTool in mainTool2.Tools)
					{
						PopupMenuTool subTool2 = null;
						subTool2 = subTool as PopupMenuTool;
						if (subTool2 != null)
						{
							foreach (StateButtonTool subTool3 in subTool2.Tools)
							{
								// Only parts 1 and 2 are kept, so "mag.menu└G1└A└unit" is saved as
								// "G1└A", and a default button is saved as "G1└True".
								String[] nameParts = subTool3.Key.Split(new string[] { AnalyteMagToolManager.DELIM_PROP }, StringSplitOptions.None);
								String methodAnalyteGroupCode = nameParts[1];
								String actionName = nameParts[2];

								if (subTool3.Checked)
								{
									if (analytes.Length > 0)
									{
										analytes.Append(AnalyteMagToolManager.DELIM_LIST);
									}
									analytes.Append(methodAnalyteGroupCode);
									analytes.Append(AnalyteMagToolManager.DELIM_PROP);
									analytes.Append(actionName);
								}
							}
						}
					}
				}
			}

			analyteList = analytes.ToString();
			Main.GetInstance().SetValueForFormatTab(ref form, settingsKey, analyteList);
		}

		/// <summary>
		/// Reads the saved list and sets each entry visible through ShowResultIndividual with the
		/// manager's field name, then refreshes the menu check marks.
		/// </summary>
		public static void RestoreAnalyte(ITabForm form, DataTableProxyMulti resultTable, AnalyteMagToolManager analyteMagToolManager, UltraToolbarsManager ultraToolbarsManager, String settingsKey)
		{
			List<String> groupNames = null;
			resultTable.ShowResultGroups(ref groupNames);
			// A missing setting gives null, and then no entry is shown.
			String analyteList = Main.GetInstance().GetValueForFormatTab(ref form, settingsKey, (string)null);

			if (analyteList != null)
			{
				foreach (String analyte in analyteList.Split(new string[] { DELIM_LIST }, StringSplitOptions.None))
				{
					String[] nameParts = analyte.Split(new string[] { DELIM_PROP }, StringSplitOptions.None);
					// Entries without a delimiter are skipped, including the one empty entry
					// produced by an empty saved string; a failing entry is skipped silently.
					if (nameParts.Length > 1)
					{
						try
						{
							String methodAnalyteGroupCode = nameParts[0];
							String actionName = nameParts[1];


							resultTable.ShowResultIndividual(methodAnalyteGroupCode, analyteMagToolManager._fieldName_FieldParameter, actionName, true);
						}
						catch (Exception)
						{
						}
					}
				}
			}

			// Runs even when nothing was restored, so the check marks match the result table.
			analyteMagToolManager.UpdateListOfSelectedAnalytes();
		}
	}
}
