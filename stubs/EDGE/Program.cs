// Stand-in for the host program EDGE.exe: starts the main window (SyreRa.EDGE.Forms.Main).
using System;
using System.IO;
using System.Runtime.CompilerServices;

namespace EDGE
{
	internal static class Program
	{
		[STAThread]
		private static void Main(string[] args)
		{
			// Started as "EDGE\EDGE.exe" under Mono, the program's folder is taken for the starting folder: it then runs
			// itself again in a domain whose base is its own folder, where its assemblies and the formats are.
			string folder = Path.GetDirectoryName(Path.GetFullPath(typeof(Program).Assembly.Location.Replace('\\', Path.DirectorySeparatorChar)));
			if (Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory).TrimEnd(Path.DirectorySeparatorChar) != folder)
			{
				AppDomain domain = AppDomain.CreateDomain("EDGE.exe", null, new AppDomainSetup { ApplicationBase = folder });
				domain.ExecuteAssembly(Path.Combine(folder, "EDGE.exe"), args);
				return;
			}
			Run(args);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void Run(string[] args)
		{
			SyreRa.EDGE.Forms.Main.Run(args);
		}
	}
}
