// Stand-in for the data engine's base class of format handlers (SyreRa.EDP.EddCustomHandler): the
// members a format handler overrides or calls.
using System;
using System.Data;
using System.Linq;

namespace SyreRa.EDP
{
	public partial class EddCustomHandler
	{
		public struct TestAlternateKey
		{
			public int sample_id;
			public string analytic_method;
			public DateTime analysis_date;
			public string fraction;
			public string test_type;
		}

		protected EddError _Err;
		protected TestAlternateKey testWasRetrieved;
		protected int currentTestId;

		public string[] CommentIndicator { get; set; }

		public virtual EddError Err
		{
			get { return _Err; }
			set { _Err = value; }
		}

		public virtual string edpSubmit_Url
		{
			get { return string.Empty; }
		}

		public virtual void AddDataHandlers(ref EddFormatDefinition efd)
		{
		}

		/// <summary>Loads a file into the format's tables; false when the file kind is unknown.</summary>
		public virtual bool Open(string filename, ref EddFormatDefinition efd, string tablename = "")
		{
			return false;
		}

		public virtual string PopulatePreSamplingEdd(EddFormatDefinition efd, EddPackage pkg, string taskCode, string fieldOrLab)
		{
			return null;
		}

		public virtual void Grid_AfterCellUpdate(object sender, object e, object edp)
		{
		}

		public virtual void Grid_ClickCellButton(object sender, object e, object edp)
		{
		}

		/// <summary>The text of an error code: its name with the underscores as spaces.</summary>
		public virtual string ErrorMessage(EddErrors err)
		{
			return err.ToString().Replace('_', ' ');
		}

		public static string ToUpper(object value)
		{
			return Convert.ToString(value).ToUpper();
		}

		public virtual void AddError(DataRow row, EddErrors error)
		{
			EddError errors = new EddError(row.RowError);
			if (!errors.Check(error))
			{
				errors.Errors.Add(error);
				row.RowError = errors.ToString();
			}
		}

		/// <summary>The sample_id of the row's sys_sample_code in the package's dt_sample, else in the database; -1 when unknown.</summary>
		public virtual int GetSampleId(DataRow eddRow, DataRow targetRow)
		{
			string code = Convert.ToString(eddRow["sys_sample_code"]);
			DataSet pkg = (eddRow.Table.DataSet as EddFormatDefinition)?.package;
			if (pkg != null && pkg.Tables.Contains("dt_sample"))
			{
				DataRow found = pkg.Tables["dt_sample"].Rows.Cast<DataRow>().FirstOrDefault(r => Convert.ToString(r["sys_sample_code"]) == code);
				if (found != null)
					return Convert.ToInt32(found["sample_id"]);
			}
			object id = (pkg as EddPackage)?.Connection?.ExecuteScalar("select sample_id from dt_sample where sys_sample_code = @p0", code);
			return id == null ? -1 : Convert.ToInt32(id);
		}

		/// <summary>The internal value that rt_remap_detail maps the external value to; the value itself without a remap.</summary>
		public virtual string GetRemapInternal(string remapCode, string externalField, string externalValue, DataSet package)
		{
			return Remap(package, remapCode, externalField, "external_value", externalValue, "internal_value");
		}

		/// <summary>The external value that rt_remap_detail maps the internal value to; the value itself without a remap.</summary>
		public virtual string GetRemapExternal(string remapCode, string externalField, string internalValue, DataSet package)
		{
			return Remap(package, remapCode, externalField, "internal_value", internalValue, "external_value");
		}

		private static string Remap(DataSet package, string remapCode, string externalField, string fromColumn, string value, string toColumn)
		{
			if (package == null || !package.Tables.Contains("rt_remap_detail"))
				return value;
			DataRow found = package.Tables["rt_remap_detail"].Rows.Cast<DataRow>().FirstOrDefault(r => Convert.ToString(r["remap_code"]) == remapCode && Convert.ToString(r["external_field"]) == externalField && string.Equals(Convert.ToString(r[fromColumn]), value, StringComparison.OrdinalIgnoreCase));
			return found == null ? value : Convert.ToString(found[toColumn]);
		}
	}
}
