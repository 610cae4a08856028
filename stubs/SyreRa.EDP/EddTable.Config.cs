// Stand-in for the data engine's EDD table (SyreRa.EDP.EddTable): the table group named in the format schema.
namespace SyreRa.EDP
{
	public partial class EddTable
	{
		/// <summary>The table's group from the schema (edp:group attribute of the table element), e.g. "field".</summary>
		public string Group { get; set; } = string.Empty;
	}
}
