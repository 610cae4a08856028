// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the configuration tool (EDGE_Configuration.dll beside
// the program) in the Tools menu, run through IEdgeConfigTool, and its migration of an old installation.
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using SyreRa.EDGE.Helpers;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		partial void AddConfigurationEntries(ToolStripMenuItem tools)
		{
			string file = Path.Combine(Path.GetDirectoryName(typeof(Main).Assembly.Location), "EDGE_Configuration.dll");
			if (!File.Exists(file))
				return;
			tools.DropDownItems.Add("&Configuration...", null, (s, e) => RunConfigurationTool(file, false));
			ToolStripItem migrate = tools.DropDownItems.Add("&Migrate Settings and Format...", null, (s, e) => RunConfigurationTool(file, true));
			tools.DropDownOpening += (s, e) => migrate.Enabled = GetFormat() != null;
		}

		/// <summary>Creates the configuration tool and runs it (Execute), or its migration of an old installation.</summary>
		public void RunConfigurationTool(string file, bool migrate)
		{
			try
			{
				Type type = Assembly.LoadFrom(file).GetType("EDGE_Configuration.Forms.ConfigurationForm", true);
				using (Form tool = (Form)Activator.CreateInstance(type))
				{
					if (migrate)
						type.GetMethod("migrateSettingsAndFormat").Invoke(tool, null);
					else
						((IEdgeConfigTool)tool).Execute();
				}
			}
			catch (Exception ex)
			{
				MessageBoxHelper.ShowError((ex is TargetInvocationException ? ex.InnerException : ex).Message);
			}
		}
	}
}
