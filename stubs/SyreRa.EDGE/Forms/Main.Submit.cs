// Stand-in for the host's sign-and-submit entry (SyreRa.EDGE.Forms.Main): the format's FormatInfo prepares a copy of
// the EDD (PrepareForSignAndSubmit), then the format plug-in's SignSubmit dialog signs, saves or submits that copy.
using System;
using System.Data;
using System.Windows.Forms;
using SyreRa.EDP;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		partial void AddSignSubmitEntries(ToolStripMenuItem file)
		{
			file.DropDownItems.Add("Sign and S&ubmit EDD...", null, (s, e) => SignAndSubmit());
		}

		/// <summary>Prepares a copy of the open EDD and shows the format's SignSubmit dialog on it.</summary>
		public void SignAndSubmit()
		{
			if (_format == null)
				return;
			EddFormatDefinition source = _format.Edd;
			EddFormatDefinition edd = (EddFormatDefinition)source.Copy();
			edd.Schema = source.Schema;
			edd.package = source.package;
			edd.CustomHandler = source.CustomHandler;
			edd.CommentIndicator = source.CommentIndicator;
			edd.Name = source.Name;
			edd.Filename = source.Filename;
			bool loadEdp = false;
			FormatInfoEQEDD info = (FormatInfoEQEDD)_format.FormatInfo;
			if (!info.PrepareForSignAndSubmit(ref edd, ref loadEdp))
				return;
			Type dialogType = info.GetType().Assembly.GetType("SignSubmit");
			using (Form dialog = (Form)Activator.CreateInstance(dialogType, edd))
				dialog.ShowDialog(this);
		}
	}
}
