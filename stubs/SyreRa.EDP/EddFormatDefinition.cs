// Stand-in for the data engine's format definition (SyreRa.EDP.EddFormatDefinition): the EDD tables,
// the reference package and the compiled format schema.
using System.Data;
using System.Xml.Schema;

namespace SyreRa.EDP
{
	public partial class EddFormatDefinition : DataSet
	{
		private EddPackage _package = new EddPackage { DataSetName = "package" };

		public EddPackage package
		{
			get { return _package; }
			set { _package = value; }
		}

		public XmlSchema Schema { get; set; }

		public string[] CommentIndicator { get; set; } = new string[] { "#" };
	}
}
