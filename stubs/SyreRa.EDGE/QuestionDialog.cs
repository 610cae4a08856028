// Stand-in for the host's text-entry dialog (SyreRa.EDGE.Forms.QuestionDialog).
using System;
using System.Windows.Forms;

namespace SyreRa.EDGE.Forms
{
	public partial class QuestionDialog : Form
	{
		/// <summary>
		/// When set, the dialog is answered without being shown: it gets the message and returns the text entered,
		/// or null for Cancel (used by automated runs).
		/// </summary>
		public static Func<string, string> Answer;

		private readonly TextBox _textBox = new TextBox { Dock = DockStyle.Top };

		private QuestionDialog(string title, string message, string value, int maxLength)
		{
			Text = title;
			Width = 360;
			Height = 150;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			if (maxLength > 0)
				_textBox.MaxLength = maxLength;
			_textBox.Text = value;
			Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
			Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
			Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
			buttons.Controls.Add(ok);
			buttons.Controls.Add(cancel);
			Controls.Add(_textBox);
			Controls.Add(new Label { Text = message, Dock = DockStyle.Top, Height = 40 });
			Controls.Add(buttons);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		/// <summary>
		/// Asks for a text of at most maxLength characters (0: no limit). On OK, value holds the text entered.
		/// </summary>
		public static DialogResult ShowQuestionDialog(string title, string message, ref string value, int maxLength)
		{
			if (Answer != null)
			{
				string answer = Answer(message);
				if (answer == null)
					return DialogResult.Cancel;
				value = maxLength > 0 && answer.Length > maxLength ? answer.Substring(0, maxLength) : answer;
				return DialogResult.OK;
			}
			using (QuestionDialog dialog = new QuestionDialog(title, message, value, maxLength))
			{
				DialogResult result = dialog.ShowDialog();
				if (result == DialogResult.OK)
					value = dialog._textBox.Text;
				return result;
			}
		}
	}
}
