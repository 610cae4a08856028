// Stand-in for the data engine's EDD table loading (SyreRa.EDP.EddTable): load brackets and the
// events a handler hooks on them.
using System.Data;

namespace SyreRa.EDP
{
	public delegate void EddTableEventHandler(EddTable table);

	public partial class EddTable
	{
		public event EddTableEventHandler BeforeDataLoad;
		public event EddTableEventHandler AfterDataLoad;

		public string Filename { get; set; }

		public string FileExtension { get; set; }

		public DataRow this[int index]
		{
			get { return Rows[index]; }
		}

		public void InitializeLoad()
		{
			BeforeDataLoad?.Invoke(this);
			BeginLoadData();
		}

		public void FinalizeLoad()
		{
			EndLoadData();
			AfterDataLoad?.Invoke(this);
		}

		public void OnColumnChanged(DataRow row, DataColumn column)
		{
			OnColumnChanged(new DataColumnChangeEventArgs(row, column, row[column]));
		}
	}
}
