// Stand-in for the host program's open format (SyreRa.EDGE.Format): opening a format from its schema and reference
// values (as the designer does), and the path of the schema.
using System.Windows.Forms;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class Format
	{
		public Format()
		{
		}

		public Format(string xsdPath, string name, Control parent, string rvfPath)
		{
			Edd = EddFormatDefinition.Load(xsdPath, rvfPath);
			Edd.Name = name;
		}

		public string FormatFileName => Edd.Filename;
	}
}
