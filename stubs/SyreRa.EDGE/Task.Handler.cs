// Stand-in for the host's field task (SyreRa.EDGE.Task).
namespace SyreRa.EDGE
{
	public partial class Task
	{
		public string TaskCode { get; set; }
	}
}
