// Stand-in for the host's field task (SyreRa.EDGE.Task): two tasks are the same when their task codes are.
namespace SyreRa.EDGE
{
	public partial class Task
	{
		public override bool Equals(object obj) => obj is Task other && other.TaskCode == TaskCode;

		public override int GetHashCode() => (TaskCode ?? string.Empty).GetHashCode();
	}
}
