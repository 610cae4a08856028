// Stand-in for the host's options (SyreRa.EDGE.OptionsEdge, OptionsAppearance): the switches the format's tabs read,
// kept in the user settings.
using System;
using SyreRa.Common;
using SyreRa.EDGE.Extra.Controls;

namespace SyreRa.EDGE
{
	public partial class OptionsEdge
	{
		public bool FlagErrorsOnChange => Flag("FlagErrorsOnChange", true);

		public bool EnableGeoWizard => Flag("EnableGeoWizard", true);

		public EDGEPrintDocument.ImageFileType EdpDefaultImageType => (EDGEPrintDocument.ImageFileType)Enum.Parse(typeof(EDGEPrintDocument.ImageFileType), CurrentUser.GetCurrentUser().GetValue("OptionsEdge.EdpDefaultImageType", "PDF"));
	}

	public partial class OptionsAppearance
	{
		private static OptionsAppearance _instance;

		public static OptionsAppearance GetInstance() => _instance ?? (_instance = new OptionsAppearance());

		public bool TouchUI => CurrentUser.GetCurrentUser().GetValue("OptionsAppearance.TouchUI", bool.FalseString) == bool.TrueString;
	}
}
