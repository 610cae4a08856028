// Stand-in for the data engine's format loading (SyreRa.EDP.EddFormatDefinition): loading a format definition into
// an existing instance, with the reference package already open (the columns' lookups come from it), as the
// configuration tool does.
using System.Data;
using System.Linq;
using System.Xml.Schema;

namespace SyreRa.EDP
{
	public partial class EddFormatDefinition
	{
		public void Load(string file, EddPackage rvf)
		{
			EddFormatDefinition loaded = Load(file, (string)null);
			Filename = loaded.Filename;
			Name = loaded.Name;
			Schema = loaded.Schema;
			package = rvf;
			foreach (XmlSchemaElement element in Schema.Items.OfType<XmlSchemaElement>().Where(e => loaded.Tables.Contains(e.Name)))
			{
				EddTable table = (EddTable)loaded.Tables[element.Name];
				loaded.Tables.Remove(table);
				Tables.Add(table);
				table.Group = element.UnhandledAttributes?.FirstOrDefault(a => a.NamespaceURI == EdpNamespace && a.LocalName == "group")?.Value ?? string.Empty;
				XmlSchemaSequence sequence = (XmlSchemaSequence)((XmlSchemaComplexType)element.ElementSchemaType).ContentTypeParticle;
				foreach (XmlSchemaElement col in sequence.Items.OfType<XmlSchemaElement>())
				{
					EddColumn column = (EddColumn)table.Columns[col.Name];
					column.Element = col;
					column.IsRequired = col.MinOccurs > 0;
					if (col.DefaultValue != null)
						column.DefaultValue = col.DefaultValue;
					XmlSchemaSimpleType type = col.ElementSchemaType as XmlSchemaSimpleType;
					if (type?.Content is XmlSchemaSimpleTypeRestriction restriction && restriction.Facets.OfType<XmlSchemaEnumerationFacet>().Any())
						column.Enumeration = type;
					string[] lookup = col.UnhandledAttributes?.FirstOrDefault(a => a.NamespaceURI == EdpNamespace && a.LocalName == "lookup")?.Value.Split('.');
					if (lookup != null && rvf != null && rvf.Tables.Contains(lookup[0]))
						column.Lookup = new EddLookup(rvf.Tables[lookup[0]], "", lookup[1], DataViewRowState.CurrentRows);
				}
			}
		}
	}
}
