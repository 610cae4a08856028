// Stand-in for the data engine's EDD column (SyreRa.EDP.EddColumn): a copy of the EDD (DataSet.Copy) creates its
// columns through the parameterless constructor.
namespace SyreRa.EDP
{
	public partial class EddColumn
	{
		public EddColumn()
		{
		}
	}
}
