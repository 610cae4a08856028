// Stand-in for the data engine's table flags (SyreRa.EDP.EddProperties), kept in the table's extended properties.
using System.Data;

namespace SyreRa.EDP
{
	public static partial class EddProperties
	{
		public partial class TableFlag
		{
			private readonly string _name;

			public TableFlag(string name)
			{
				_name = name;
			}

			public bool this[DataTable table]
			{
				get { return table.ExtendedProperties[_name] as bool? ?? false; }
				set { table.ExtendedProperties[_name] = value; }
			}
		}

		public static TableFlag IsLookup { get; } = new TableFlag("IsLookup");
	}
}
