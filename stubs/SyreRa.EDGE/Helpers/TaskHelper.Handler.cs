// Stand-in for the host's task helper (SyreRa.EDGE.Helpers.TaskHelper): a dialog to pick one of the
// tasks or type a new task code.
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE.Helpers
{
	public static partial class TaskHelper
	{
		public static Task SelectOrCreate(ref Format format, bool allowCreate, string prompt, bool modal, ref List<Task> tasks)
		{
			using (Form dialog = new Form { Text = prompt, Width = 320, Height = 120, FormBorderStyle = FormBorderStyle.FixedDialog })
			{
				ComboBox codes = new ComboBox { Dock = DockStyle.Top, DropDownStyle = allowCreate ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList };
				codes.Items.AddRange(tasks.Select(t => (object)t.TaskCode).ToArray());
				Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
				dialog.Controls.Add(codes);
				dialog.Controls.Add(ok);
				dialog.AcceptButton = ok;
				if (dialog.ShowDialog() != DialogResult.OK || string.IsNullOrEmpty(codes.Text))
					return null;
				Task task = tasks.FirstOrDefault(t => t.TaskCode == codes.Text);
				if (task == null)
				{
					task = new Task { TaskCode = codes.Text };
					tasks.Add(task);
				}
				return task;
			}
		}
	}
}
