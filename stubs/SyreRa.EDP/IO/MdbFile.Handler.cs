// Stand-in for the data engine's Access loader (SyreRa.EDP.IO.MdbFile), through the Access OLE DB
// provider (Windows only): every database table named as an EDD table fills it.
using System.Data;
using System.Data.OleDb;

namespace SyreRa.EDP.IO
{
	public static partial class MdbFile
	{
		public static bool LoadDatabase(string filename, EddFormatDefinition efd)
		{
			bool loaded = false;
			using (OleDbConnection cn = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + filename))
			{
				cn.Open();
				foreach (DataRow t in cn.GetSchema("Tables").Select("TABLE_TYPE = 'TABLE'"))
				{
					EddTable table = efd.GetTable(t["TABLE_NAME"].ToString());
					if (table == null)
						continue;
					table.InitializeLoad();
					using (OleDbDataAdapter da = new OleDbDataAdapter("select * from [" + table.TableName + "]", cn))
						da.Fill(table);
					table.FinalizeLoad();
					loaded = true;
				}
			}
			return loaded;
		}
	}
}
