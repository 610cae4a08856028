// Stand-in for the data engine's base class of format handlers (SyreRa.EDP.EddCustomHandler):
// errors are kept per column in the DataRow column error text, in the form EddError reads.
using System.Data;

namespace SyreRa.EDP
{
	public partial class EddCustomHandler
	{
		public void AddError(DataRow row, DataColumn column, EddErrors error)
		{
			EddError errors = new EddError(row.GetColumnError(column));
			if (!errors.Check(error))
			{
				errors.Errors.Add(error);
				row.SetColumnError(column, errors.ToString());
			}
		}

		public void RemoveError(DataRow row, DataColumn column, EddErrors error)
		{
			EddError errors = new EddError(row.GetColumnError(column));
			if (errors.Errors.Remove(error))
			{
				row.SetColumnError(column, errors.ToString());
			}
		}
	}
}
