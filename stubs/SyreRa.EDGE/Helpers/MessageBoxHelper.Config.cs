// Stand-in for the host's message helper (SyreRa.EDGE.Helpers.MessageBoxHelper): the message boxes and questions of the
// configuration tool.
using System;
using System.Windows.Forms;

namespace SyreRa.EDGE.Helpers
{
	public partial class MessageBoxHelper
	{
		/// <summary>
		/// When set (e.g. by a test), questions and messages are answered by it (text, buttons) instead of a modal box.
		/// </summary>
		public static Func<string, MessageBoxButtons, DialogResult> Answer;

		public static DialogResult Show(string text) => Show(null, text, string.Empty, MessageBoxButtons.OK, MessageBoxIcon.None);

		public static DialogResult Show(string text, string caption) => Show(null, text, caption, MessageBoxButtons.OK, MessageBoxIcon.None);

		public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => Show(null, text, caption, buttons, MessageBoxIcon.None);

		public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => Show(null, text, caption, buttons, icon);

		public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => Show(owner, text, caption, buttons, MessageBoxIcon.None);

		private static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
		{
			if (Answer != null)
				return Answer(text, buttons);
			return MessageBox.Show(owner, text, caption, buttons, icon);
		}
	}
}
