// Stand-in for the host's tab interfaces (SyreRa.EDGE.Forms.ITab, ITabForm and its family): the members the host calls
// on a tab. ITabForm and ITabFormDataStatus carry the set the 003 C# forms implement; the newer members of the 002
// Forms\ copies (GetUsedTableNames, IsCompatibleFormat, TabRowsCount, HasSPMRows, TabInError) are not host calls here.
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial interface ITab
	{
		string Name { get; }
	}

	public partial interface ITabForm : IApplicationComponent
	{
		void Handler_AfterFormatOpened(object sender, EventArgsFormat e);

		void Handler_AfterEddClosed(object sender, EventArgsEdd e);

		void Handler_BeforeEddSave(object sender, EventArgsEdd e);

		void Handler_AfterTaskFilterChanged(object sender, EventArgsTaskFilter e);

		void Handler_AfterLocationFilterChanged(object sender, EventArgsLocationFilter e);

		void Handler_AfterLocationSelected(object sender, IApplicationComponentLocationChooser locationChooser);

		void Handler_AfterTabSelected(object sender, ITabForm selectedTab);

		bool Enabled { get; set; }

		Form Form { get; }

		ToolTip GetToolTip();

		void Print();
	}

	public partial interface ITabFormDataStatus : ITabForm, ITab
	{
		List<DataRow> GetTabDataRows(List<Task> tasks, DataRow locationRow);

		void EvaluateErrorCounter(List<DataRow> rows, ref int errorCount);

		void EvaluateRowCounters(List<DataRow> rows, ref int rowCount, ref int completeCount, ref int incompleteCount);
	}

	public partial interface ITabRowsCount
	{
		int TabRowsCount(DataRow locationRow);
	}

	public partial interface ITabSpmData
	{
		bool HasSPMRows(DataRow locationRow);
	}

	public partial interface ITabExporterLite
	{
		void EnableExportToLite(LiteManager liteManager, bool enableFlag);

		void Handler_Form_LiteToolbar_AddItemsToExport(object sender);
	}
}

namespace SyreRa.EDGE
{
	public partial interface IApplicationComponent : Forms.ITab
	{
	}

	public partial interface IApplicationComponentLocationChooser
	{
		List<DataRow> GetSelectedLocations();

		void UpdateDataStatus(DataRow locationRow);
	}

	public partial interface IFormSnapshot
	{
		Form Form { get; }

		List<Extra.Helpers.TagMemoryStream> GetStreamsToPrint(DataRow locationRow);
	}

	public partial interface ITabFormTouchUI
	{
		List<IUserInputField> GetUserInputFields();
	}

	public partial interface IReceiverDataRow
	{
		bool ReceiveRows(ref object sender, ref List<DataRow> listOfRows);

		object CanReceiveRows(ref object sender, ref List<DataRow> listOfRows);
	}
}
