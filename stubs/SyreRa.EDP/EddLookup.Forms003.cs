// Stand-in for the data engine's column lookups (SyreRa.EDP.EddLookup, SyreRa.EDP.Forms.EddDropDown): a lookup is a view of
// its reference table, its drop-down lists that view; an enumeration lists the values of its facets.
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Schema;

namespace SyreRa.EDP
{
	public partial class EddLookup : DataView
	{
		public EddLookup(DataTable table, string rowFilter, string sort, DataViewRowState rowState)
			: base(table, rowFilter, sort, rowState)
		{
		}
	}

	public static partial class EddLookupExtensions
	{
		extension(DataView lookup)
		{
			/// <summary>The lookup's drop-down: a list bound to the lookup view.</summary>
			public Forms.EddDropDown DropDown => new Forms.EddDropDown(lookup);
		}

		/// <summary>The values of an enumeration type's facets.</summary>
		public static IEnumerable<T> Cast<T>(this XmlSchemaSimpleType enumeration)
		{
			XmlSchemaSimpleTypeRestriction restriction = enumeration.Content as XmlSchemaSimpleTypeRestriction;
			return restriction == null ? Enumerable.Empty<T>() : restriction.Facets.OfType<XmlSchemaEnumerationFacet>().Select(f => f.Value).Cast<T>();
		}
	}
}

namespace SyreRa.EDP.Forms
{
	public partial class EddDropDown
	{
		public EddDropDown(DataView lookup)
		{
			DropDown = new BindingSource { DataSource = lookup };
		}

		public BindingSource DropDown { get; }
	}
}
