// Stand-in for the data engine's format loading (SyreRa.EDP.EddFormatDefinition): the EDD tables come
// from the format schema (.xsd), with their group (edp:group), the reference values (package) from the format's .rvf (DataSet XML).
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Schema;

namespace SyreRa.EDP
{
	public partial class EddFormatDefinition
	{
		public const string EdpNamespace = "urn:syrera-edp";

		public string Name { get; set; }

		public string Filename { get; set; }

		public EddCustomHandler CustomHandler { get; set; }

		public EddTable GetTable(string tableName)
		{
			return Tables[tableName] as EddTable;
		}

		private static void SetKey(DataSet package, string tableName, params string[] columns)
		{
			if (package.Tables.Contains(tableName))
				package.Tables[tableName].PrimaryKey = columns.Select(c => package.Tables[tableName].Columns[c]).ToArray();
		}

		/// <summary>
		/// Each top-level element of the schema with a sequence is an EDD table, its child elements
		/// the columns (type from the simple type, lookup from the edp:lookup="table.key" attribute).
		/// </summary>
		public static EddFormatDefinition Load(string xsdPath, string rvfPath)
		{
			EddFormatDefinition efd = new EddFormatDefinition();
			efd.Filename = Path.GetFullPath(xsdPath);
			efd.Name = Path.GetFileNameWithoutExtension(xsdPath);
			efd.DataSetName = efd.Name;
			using (XmlReader reader = XmlReader.Create(efd.Filename))
				efd.Schema = XmlSchema.Read(reader, null);
			XmlSchemaSet set = new XmlSchemaSet();
			set.XmlResolver = new XmlUrlResolver();
			set.Add(efd.Schema);
			set.Compile();
			EddPackage pkg = new EddPackage();
			if (rvfPath != null && File.Exists(rvfPath))
				pkg.ReadXml(rvfPath);
			// The reference tables keep the keys they have in the database, which Rows.Find needs.
			SetKey(pkg, "rt_company", "company_code");
			SetKey(pkg, "rt_unit_conversion_factor", "reported_unit", "target_unit");
			efd.package = pkg;
			foreach (XmlSchemaElement element in efd.Schema.Items.OfType<XmlSchemaElement>())
			{
				XmlSchemaSequence sequence = (element.ElementSchemaType as XmlSchemaComplexType)?.ContentTypeParticle as XmlSchemaSequence;
				if (sequence == null)
					continue;
				EddTable table = new EddTable(element.Name);
				table.Group = element.UnhandledAttributes?.FirstOrDefault(a => a.NamespaceURI == EdpNamespace && a.LocalName == "group")?.Value ?? string.Empty;
				foreach (XmlSchemaElement col in sequence.Items.OfType<XmlSchemaElement>())
				{
					EddColumn column = new EddColumn(col.Name, col.ElementSchemaType.Datatype?.ValueType ?? typeof(string));
					XmlAttribute lookup = col.UnhandledAttributes?.FirstOrDefault(a => a.NamespaceURI == EdpNamespace && a.LocalName == "lookup");
					if (lookup != null)
					{
						string[] parts = lookup.Value.Split('.');
						if (pkg.Tables.Contains(parts[0]))
							column.Lookup = new EddLookup(pkg.Tables[parts[0]], "", parts[1], DataViewRowState.CurrentRows);
					}
					table.Columns.Add(column);
				}
				efd.Tables.Add(table);
			}
			return efd;
		}
	}
}
