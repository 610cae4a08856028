// Stand-in for the host's SQL text wrapper (SyreRa.Common.Data.SafeSqlString).
namespace SyreRa.Common.Data
{
	public partial class SafeSqlString
	{
		private readonly string _sql;

		public SafeSqlString(string sql)
		{
			_sql = sql;
		}

		public override string ToString()
		{
			return _sql;
		}
	}
}
