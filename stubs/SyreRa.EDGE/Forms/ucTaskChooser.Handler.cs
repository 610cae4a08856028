// Stand-in for the host's task chooser (what Main.GetTaskChooser() returns): the tasks of the open EDD.
using System.Collections.Generic;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class ucTaskChooser : UserControl
	{
		private readonly List<Task> _tasks = new List<Task>();

		public List<Task> GetTasks()
		{
			return _tasks;
		}
	}
}
