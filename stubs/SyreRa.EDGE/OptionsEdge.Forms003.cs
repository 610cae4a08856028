// Stand-in for the host's EDGE options (SyreRa.EDGE.OptionsEdge): the switches the custom forms' controls read, kept in
// the user settings.
namespace SyreRa.EDGE
{
	public partial class OptionsEdge
	{
		/// <summary>True when every new EDD row needs a task code.</summary>
		public bool EddTaskCodeRequired => Flag("EddTaskCodeRequired", false);

		/// <summary>True when the chain of custody also offers the field method-analyte groups.</summary>
		public bool CocFieldMag => Flag("CocFieldMag", false);

		/// <summary>True when the chain of custody shows the groups' descriptions beside their codes.</summary>
		public bool COCDescVisible => Flag("COCDescVisible", false);

		/// <summary>True when grids fit their column widths to their content.</summary>
		public bool AutosizeWidths => Flag("AutosizeWidths", true);
	}
}
