// Stand-in for the data engine's EDD column (SyreRa.EDP.EddColumn): a column with its lookup values.
using System;
using System.Data;

namespace SyreRa.EDP
{
	public partial class EddColumn : DataColumn
	{
		public EddColumn(string columnName, Type dataType)
			: base(columnName, dataType)
		{
		}

		/// <summary>The reference rows of the column, sorted on the lookup key; null without a lookup.</summary>
		public DataView Lookup { get; set; }
	}
}
