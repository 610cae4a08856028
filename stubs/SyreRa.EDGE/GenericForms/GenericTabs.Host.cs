// Stand-in for the host's generic tabs (SyreRa.EDGE.GenericForms.Forms.*) that a format's FormatInfo creates: each is
// a plain tab showing one EDD table in a grid through a proxy (grid menu above), filtered by task and location.
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;

namespace SyreRa.EDGE.GenericForms.Forms
{
	public partial class TabGenericProxyMulti : Form, ITabForm
	{
		private readonly DataTableProxyMulti _proxy = new DataTableProxyMulti();
		private readonly ToolTip _toolTip = new ToolTip();

		public TabGenericProxyMulti(string tableName, DataTableProxyMulti.SpmTables spmTable, string name)
		{
			Disposed += (s, e) => _toolTip.Dispose();
			Name = name;
			Text = name;
			Grid = new UltraGrid { Dock = DockStyle.Fill };
			Menu = new ucGridMenu { Dock = DockStyle.Top };
			Controls.Add(Grid);
			Controls.Add(Menu);
			_proxy.TableNameMaster = tableName;
			_proxy.TableSpm = spmTable;
			UltraGrid grid = Grid;
			Form form = this;
			_proxy.AssignUltraGrid(ref grid, ref form);
			Menu.AssignProxyMulti(_proxy);
			JoinFileButton();
		}

		partial void JoinFileButton();

		public UltraGrid Grid { get; }

		public new ucGridMenu Menu { get; }

		public bool CardView
		{
			get { return Grid.DisplayLayout.Bands[0].CardView; }
			set { _proxy.CardView(value, true); }
		}

		public bool ShowCommentLines
		{
			get { return _proxy.ShowCommentLines; }
			set { _proxy.ShowCommentLines = value; }
		}

		public DataTableProxyMulti GetProxy() => _proxy;

		public virtual void Handler_AfterFormatOpened(object sender, EventArgsFormat e) => _proxy.Handler_AfterFormatOpened(sender, e);

		public virtual void Handler_BeforeEddOpen(object sender, EventArgsEdd e) => _proxy.Handler_BeforeEddOpened(sender, e);

		public virtual void Handler_AfterEddOpen(object sender, EventArgsEdd e) => _proxy.Handler_AfterEddOpened(sender, e);

		public void Handler_AfterEddClosed(object sender, EventArgsEdd e) => _proxy.RefreshTable(true);

		public void Handler_BeforeEddSave(object sender, EventArgsEdd e)
		{
			Grid.UpdateData();
		}

		public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e) => _proxy.Handler_AfterTaskFilterChanged(sender, e);

		public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e) => _proxy.Handler_AfterLocationFilterChanged(sender, e);

		public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser) => _proxy.Handler_AfterLocationSelected(sender, locationChooser);

		public void Handler_AfterTabSelected(object sender, ITabForm selectedTab) => _proxy.Handler_AfterTabSelected(sender, selectedTab, selectedTab == this);

		public Form Form => this;

		public ToolTip GetToolTip() => _toolTip;

		public void Print() => _proxy.Print();
	}

	public partial class FieldLoggerDataForm : TabGenericProxyMulti
	{
		public FieldLoggerDataForm() : base("field_logger_data", DataTableProxyMulti.SpmTables.None, "field_logger_data")
		{
		}
	}

	public partial class EquipmentDataForm : TabGenericProxyMulti
	{
		public EquipmentDataForm() : base("Equipment_v1", DataTableProxyMulti.SpmTables.None, "Equipment_v1")
		{
		}
	}

	/// <summary>The history of a value: the rows of a table, newest first, read only.</summary>
	public partial class TabGenericHistory : TabGenericProxyMulti
	{
		private string _dateColumn;

		public TabGenericHistory(string name, string valueName) : base(null, DataTableProxyMulti.SpmTables.None, name)
		{
		}

		public void ShowCurrentData(string tableName, string dateColumn, string valueColumn)
		{
			GetProxy().TableNameMaster = tableName;
			_dateColumn = dateColumn;
			GetProxy().ShowColumnMaster(FormatInfoEQEDD.FIELD_LocationColKey, typeof(string), Main.GetInstance().GetCaption(FormatConfig.CustomCaption.Location), true);
			GetProxy().ShowColumnMaster(dateColumn, typeof(System.DateTime), dateColumn, true);
			GetProxy().ShowColumnMaster(valueColumn, typeof(decimal), valueColumn, true);
		}

		public override void Handler_AfterEddOpen(object sender, EventArgsEdd e)
		{
			base.Handler_AfterEddOpen(sender, e);
			if (_dateColumn != null && GetProxy().Rows.Count > 0)
				GetProxy().Rows[0].Table.DefaultView.Sort = GetProxy().GetColumnNameMasterFromEDD(_dateColumn) + " DESC";
		}
	}

	public partial class TabLithology : TabGenericProxyMulti
	{
		public TabLithology(FormatInfoEQEDD formatInfo) : base(FormatInfoEQEDD.TABLE_Lithology, DataTableProxyMulti.SpmTables.None, "Lithology")
		{
		}
	}

	/// <summary>Calibrations of the equipment (the calibration table; the notes table beside it).</summary>
	public partial class TabGenericCalibration : TabGenericProxyMulti
	{
		public TabGenericCalibration(string equipmentTable, string calibrationTable, string notesTable, string name) : base(calibrationTable, DataTableProxyMulti.SpmTables.None, name)
		{
		}
	}

	/// <summary>Samples (top) and their specimens (bottom).</summary>
	public partial class TabFieldSampleSpecimen : TabGenericProxyMulti
	{
		private readonly DataTableProxyMulti _specimens = new DataTableProxyMulti();

		public TabFieldSampleSpecimen(IFormatInfoGeo formatInfo, string name) : base(formatInfo.GetTableGeoSample(), DataTableProxyMulti.SpmTables.None, name)
		{
			UltraGrid grid = new UltraGrid { Dock = DockStyle.Bottom, Height = 200 };
			Controls.Add(grid);
			_specimens.TableNameMaster = formatInfo.GetTableGeoSampleSpecimen();
			Form form = this;
			_specimens.AssignUltraGrid(ref grid, ref form);
		}

		public DataTableProxyMulti GetProxySample() => GetProxy();

		public DataTableProxyMulti GetProxySpecimen() => _specimens;

		public override void Handler_AfterFormatOpened(object sender, EventArgsFormat e)
		{
			base.Handler_AfterFormatOpened(sender, e);
			_specimens.Handler_AfterFormatOpened(sender, e);
		}

		public override void Handler_AfterEddOpen(object sender, EventArgsEdd e)
		{
			base.Handler_AfterEddOpen(sender, e);
			_specimens.Handler_AfterEddOpened(sender, e);
		}
	}

	/// <summary>The files attached to the locations.</summary>
	public partial class TabLocationFiles : TabGenericProxyMulti
	{
		public TabLocationFiles(string name) : base("Files_v1", DataTableProxyMulti.SpmTables.None, name)
		{
		}
	}
}
