// Stand-in for the host's message box helper (SyreRa.Common.Message).
using System;
using System.Windows.Forms;

namespace SyreRa.Common
{
	public static partial class Message
	{
		public static void Show(Exception ex)
		{
			MessageBox.Show(ex.Message, ex.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
