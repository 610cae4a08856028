// Stand-in for the host's task chooser (what Main.GetTaskChooser() returns): a drop-down of the EDD's tasks; the
// chosen task filters the tabs.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class ucTaskChooser
	{
		private readonly ComboBox _combo = new ComboBox { Dock = DockStyle.Fill, DropDownStyle = ComboBoxStyle.DropDownList };

		public event EventHandler AfterTaskSelected;

		public ucTaskChooser()
		{
			Height = 24;
			Controls.Add(_combo);
			_combo.SelectedIndexChanged += (s, e) => AfterTaskSelected?.Invoke(this, EventArgs.Empty);
		}

		/// <summary>Lists the tasks (an empty first entry stands for all tasks).</summary>
		public void SetTasks(IEnumerable<Task> tasks)
		{
			_tasks.Clear();
			_tasks.AddRange(tasks);
			_combo.Items.Clear();
			_combo.Items.Add(string.Empty);
			_combo.Items.AddRange(_tasks.Cast<object>().ToArray());
		}

		public Task GetTask()
		{
			return _combo.SelectedItem as Task;
		}

		public string GetTaskCode()
		{
			return GetTask()?.TaskCode;
		}

		public void SelectTask(string taskCode)
		{
			_combo.SelectedItem = _tasks.FirstOrDefault(t => t.TaskCode == taskCode) ?? (object)string.Empty;
		}
	}
}
