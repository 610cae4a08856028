// Stand-in for the host's message box helper (SyreRa.Common.Message): a message with its kind, title and buttons.
using System;
using System.Windows.Forms;

namespace SyreRa.Common
{
	public static partial class Message
	{
		public enum Type
		{
			Information,
			Warning,
			Error,
			Question
		}

		/// <summary>When set (e.g. by a test), messages are answered by it instead of a modal box.</summary>
		public static Func<string, MessageBoxButtons, DialogResult> Answer;

		public static DialogResult Show(string text) => Show(text, Type.Information, string.Empty, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1);

		public static DialogResult Show(string text, Type type, string caption, MessageBoxButtons buttons, MessageBoxDefaultButton defaultButton)
		{
			if (Answer != null)
				return Answer(text, buttons);
			MessageBoxIcon icon = type == Type.Warning ? MessageBoxIcon.Warning : type == Type.Error ? MessageBoxIcon.Error : type == Type.Question ? MessageBoxIcon.Question : MessageBoxIcon.Information;
			return MessageBox.Show(text, caption, buttons, icon, defaultButton);
		}
	}
}
