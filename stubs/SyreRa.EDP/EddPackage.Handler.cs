// Stand-in for the data engine's reference value package (SyreRa.EDP.EddPackage): the rt_* tables and
// the database connection.
using System.Data;
using SyreRa.Common.Data;

namespace SyreRa.EDP
{
	public partial class EddPackage : DataSet
	{
		public Connection Connection { get; set; }
	}
}
