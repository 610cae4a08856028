// Stand-in for the host's message helper (SyreRa.EDGE.Helpers.MessageBoxHelper): the information and error messages.
using System.Windows.Forms;

namespace SyreRa.EDGE.Helpers
{
	public partial class MessageBoxHelper
	{
		public static void ShowInfo(string text)
		{
			Show(text, "EDGE", MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		public static void ShowError(string text)
		{
			Show(text, "EDGE", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
