// Stand-in for the host's base of the planned-activity tabs (SyreRa.EDGE.TabActivitySPM_Controller): a grid of an
// activity's table (water level, purge) through a proxy the derived tab configures; rows handed over by another tab
// become rows of the activity for their locations and samples.
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.GenericForms;

namespace SyreRa.EDGE
{
	public partial class TabActivitySPM_Controller : Form, ITabForm
	{
		protected DataTableProxyMulti dmProxy;
		private readonly UltraGrid _grid = new UltraGrid { Dock = DockStyle.Fill };
		private readonly ToolTip _toolTip = new ToolTip();

		public TabActivitySPM_Controller()
		{
		}

		public TabActivitySPM_Controller(string name, string activityType, string tableName, string databaseTable)
		{
			Disposed += (s, e) => _toolTip.Dispose();
			Name = name;
			Text = name;
			ActivityType = activityType;
			DatabaseTable = databaseTable;
			dmProxy = new DataTableProxyMulti { TableNameMaster = tableName, TableSpm = DataTableProxyMulti.SpmTables.None, TableSpmActivityType = activityType };
			InitializeMappingMasters();
			InitializeColumnsMaster();
			InitializeCompletnessChecks();
			ucGridMenu menu = new ucGridMenu { Dock = DockStyle.Top };
			menu.AssignProxyMulti(dmProxy);
			Controls.Add(_grid);
			Controls.Add(menu);
			Form form = this;
			dmProxy.AssignUltraGrid(ref _grid, ref form);
		}

		public string ActivityType { get; }

		/// <summary>The database table the activity's rows go to.</summary>
		public string DatabaseTable { get; }

		public UltraGrid Grid => _grid;

		public DataTableProxyMulti GetProxy() => dmProxy;

		protected virtual void InitializeMappingMasters()
		{
		}

		protected virtual void InitializeColumnsMaster()
		{
		}

		protected virtual void InitializeCompletnessChecks()
		{
		}

		/// <summary>Adds a row of the activity for each row received (its location and sample, the task chosen or the row's task).</summary>
		protected bool Process_ReceiveRows(object sender, List<DataRow> rows)
		{
			string task = Main.GetInstance().GetTaskChooser().GetTaskCode();
			foreach (DataRow row in rows)
			{
				object rowTask = task ?? (row.Table.Columns.Contains(FormatInfoEQEDD.FIELD_TaskCode) ? row[FormatInfoEQEDD.FIELD_TaskCode] : null);
				List<DataRow> parents = new List<DataRow> { row };
				dmProxy.AddRows(ref parents, rowTask, sender?.GetType().Name, true, null);
			}
			return rows.Count > 0;
		}

		public void Handler_AfterFormatOpened(object sender, EventArgsFormat e) => dmProxy.Handler_AfterFormatOpened(sender, e);

		public void Handler_BeforeEddOpen(object sender, EventArgsEdd e) => dmProxy.Handler_BeforeEddOpened(sender, e);

		public void Handler_AfterEddOpen(object sender, EventArgsEdd e) => dmProxy.Handler_AfterEddOpened(sender, e);

		public void Handler_AfterEddClosed(object sender, EventArgsEdd e) => dmProxy.RefreshTable(true);

		public void Handler_BeforeEddSave(object sender, EventArgsEdd e) => _grid.UpdateData();

		public void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e) => dmProxy.Handler_AfterTaskFilterChanged(sender, e);

		public void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e) => dmProxy.Handler_AfterLocationFilterChanged(sender, e);

		public void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser) => dmProxy.Handler_AfterLocationSelected(sender, locationChooser);

		public void Handler_AfterTabSelected(object sender, ITabForm selectedTab) => dmProxy.Handler_AfterTabSelected(sender, selectedTab, selectedTab == this);

		public Form Form => this;

		public ToolTip GetToolTip() => _toolTip;

		public void Print() => dmProxy.Print();
	}

	/// <summary>Stand-ins for the host's grid column configurators: they name the column's source of values.</summary>
	public partial class ProxyColumnConfigurator_Location
	{
		public ProxyColumnConfigurator_Location(string locationTable)
		{
			LocationTable = locationTable;
		}

		public string LocationTable { get; }
	}

	public partial class ProxyColumnConfigurator_ParentSample
	{
		public ProxyColumnConfigurator_ParentSample(string sampleColumn, string parentColumn, string locationColumn)
		{
			SampleColumn = sampleColumn;
			ParentColumn = parentColumn;
			LocationColumn = locationColumn;
		}

		public string SampleColumn { get; }
		public string ParentColumn { get; }
		public string LocationColumn { get; }
	}

	public partial class ProxyColumnConfigurator_LocationParameterValue
	{
		public ProxyColumnConfigurator_LocationParameterValue(string parameterColumn)
		{
			ParameterColumn = parameterColumn;
		}

		public string ParameterColumn { get; }
	}

	public partial class ProxyColumnConfigurator_DrillEvent
	{
	}

	public partial class ProxyColumnConfigurator_MatrixClass
	{
		private static ProxyColumnConfigurator_MatrixClass _instance;

		public static ProxyColumnConfigurator_MatrixClass GetInstance() => _instance ?? (_instance = new ProxyColumnConfigurator_MatrixClass());
	}
}
