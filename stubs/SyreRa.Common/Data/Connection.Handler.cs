// Stand-in for the host's database connection (SyreRa.Common.Data.Connection), over PostgreSQL through Npgsql.
using System;
using System.Data;
using Npgsql;

namespace SyreRa.Common.Data
{
	public partial class Connection
	{
		public enum FillModes
		{
			All
		}

		public enum Ids
		{
			sample,
			Facility,
			dt_chain_of_custody,
			dt_chain_of_custody_mag,
			dt_chain_of_custody_mag_member,
			LoggerSeriesId
		}

		public partial class Facility
		{
			public int Id { get; set; }
			public string Code { get; set; }
		}

		private readonly string _connectionString;
		private NpgsqlConnection _open;

		public Connection(string connectionString, int facilityId)
		{
			_connectionString = connectionString;
			FacilityId = facilityId;
			SelectedFacility = new Facility { Id = facilityId, Code = Convert.ToString(ExecuteScalar("select facility_code from dt_facility where facility_id = @p0", facilityId)) };
		}

		public int FacilityId { get; set; }

		public Facility SelectedFacility { get; set; }

		private NpgsqlCommand Command(NpgsqlConnection cn, string sql, object[] args)
		{
			var cmd = new NpgsqlCommand(sql, cn);
			for (int i = 0; i < args.Length; i++)
				cmd.Parameters.AddWithValue("p" + i, args[i] ?? DBNull.Value);
			return cmd;
		}

		public int Fill(DataSet ds, string tableName, string sql)
		{
			using (var cn = new NpgsqlConnection(_connectionString))
			using (var da = new NpgsqlDataAdapter(sql, cn))
				return da.Fill(ds, tableName);
		}

		public int Fill(DataSet ds, string tableName, SafeSqlString sql)
		{
			return Fill(ds, tableName, sql.ToString());
		}

		public int Fill(DataSet ds, string tableName, FillModes mode)
		{
			return Fill(ds, tableName, "select * from " + new NpgsqlCommandBuilder().QuoteIdentifier(tableName));
		}

		public object ExecuteScalar(string sql, params object[] args)
		{
			using (var cn = new NpgsqlConnection(_connectionString))
			{
				cn.Open();
				using (var cmd = Command(cn, sql, args))
				{
					var value = cmd.ExecuteScalar();
					return value == DBNull.Value ? null : value;
				}
			}
		}

		public int NewId()
		{
			return NewId((Ids)(-1));
		}

		public int NewId(Ids id)
		{
			return Convert.ToInt32(ExecuteScalar("select nextval(@p0::regclass)", SequenceName(id)));
		}

		public int CurrentId(Ids id)
		{
			return Convert.ToInt32(ExecuteScalar("select last_value from " + SequenceName(id)));
		}

		private static string SequenceName(Ids id)
		{
			return (int)id < 0 ? "id_default" : "id_" + id.ToString().ToLowerInvariant();
		}

		public void Open()
		{
			if (_open == null)
			{
				_open = new NpgsqlConnection(_connectionString);
				_open.Open();
			}
		}

		public void Close()
		{
			if (_open != null)
				_open.Dispose();
			_open = null;
		}

		public IDataReader OpenReader(string sql)
		{
			Open();
			return Command(_open, sql, new object[0]).ExecuteReader();
		}
	}
}
