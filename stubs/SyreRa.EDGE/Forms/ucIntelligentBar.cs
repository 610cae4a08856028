// Stand-in for the host's message bar (what Main.GetIntelligentBar() returns): a list of progress lines.
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class ucIntelligentBar : ListBox
	{
		public void AddLine(string line)
		{
			Items.Add(line);
		}
	}
}
