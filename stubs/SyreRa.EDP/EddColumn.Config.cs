// Stand-in for the data engine's EDD column (SyreRa.EDP.EddColumn): what the format schema says of the column.
using System.Xml.Schema;

namespace SyreRa.EDP
{
	public partial class EddColumn
	{
		/// <summary>The column's element in the format schema.</summary>
		public XmlSchemaElement Element { get; set; }

		/// <summary>The enumeration type of the column (a simple type with enumeration facets); null without one.</summary>
		public XmlSchemaSimpleType Enumeration { get; set; }

		/// <summary>True when the schema requires the element (minOccurs greater than 0).</summary>
		public bool IsRequired { get; set; }
	}
}
