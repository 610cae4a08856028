// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the custom forms. The host loads the custom-forms
// plug-in (EDGE.CustomForms.dll beside the program) and offers each of its ITabForm types as a tab named after the
// type; the format's tab order places them, and a tab is created from its type when the format does not create it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		private const string CustomFormsAssembly = "EDGE.CustomForms";

		/// <summary>The tab form types of the custom-forms plug-in (none when it is not beside the program).</summary>
		public static List<Type> GetCustomTabTypes()
		{
			Assembly plugin = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == CustomFormsAssembly);
			string file = Path.Combine(Path.GetDirectoryName(typeof(Main).Assembly.Location), CustomFormsAssembly + ".dll");
			if (plugin == null && File.Exists(file))
				plugin = Assembly.LoadFrom(file);
			if (plugin == null)
				return new List<Type>();
			return plugin.GetTypes().Where(t => t.IsClass && !t.IsAbstract && typeof(ITabForm).IsAssignableFrom(t) && t.GetConstructor(Type.EmptyTypes) != null).ToList();
		}

		partial void AddCustomTabs(List<string> tabNames)
		{
			foreach (Type type in GetCustomTabTypes().Where(t => !tabNames.Contains(t.Name)))
				tabNames.Add(type.Name);
		}

		partial void CreateCustomTab(string tabName, ref ITabForm tab)
		{
			Type type = GetCustomTabTypes().FirstOrDefault(t => t.Name == tabName);
			if (type != null)
				tab = (ITabForm)Activator.CreateInstance(type);
		}
	}
}
