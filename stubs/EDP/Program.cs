// Stand-in for the desktop data processor's part in a pre-sampling EDD: it opens the format with a database connection
// (outside EDGE: in a domain named "EDP"), attaches the format's handler from <FormatName>_Handler.dll beside the
// program, has it fill the EDD of a task and writes the EDD as DataSet XML under the file name the handler returns.
using System;
using System.Data;
using System.IO;
using System.Reflection;
using SyreRa.Common.Data;
using SyreRa.EDP;

namespace EDP
{
	public static class Program
	{
		/// <summary>EDP.exe connection-string facility-id format.xsd task-code Field|Lab output-folder; prints the EDD written.</summary>
		public static int Main(string[] args)
		{
			string folder = Path.GetDirectoryName(typeof(Program).Assembly.Location);
			if (AppDomain.CurrentDomain.FriendlyName != "EDP")
			{
				AppDomain domain = AppDomain.CreateDomain("EDP", null, new AppDomainSetup { ApplicationBase = folder });
				return domain.ExecuteAssembly(typeof(Program).Assembly.Location, args);
			}
			if (args.Length != 6)
			{
				Console.Error.WriteLine("usage: EDP.exe <connection string> <facility id> <format.xsd> <task code> <Field|Lab> <output folder>");
				return 2;
			}
			EddFormatDefinition efd = EddFormatDefinition.Load(args[2], Path.ChangeExtension(args[2], ".rvf"));
			efd.package.Connection = new Connection(args[0], int.Parse(args[1]));
			Assembly plugin = Assembly.LoadFrom(Path.Combine(folder, efd.Name + "_Handler.dll"));
			efd.CustomHandler = (EddCustomHandler)Activator.CreateInstance(plugin.GetType(efd.Name + "_Handler"));
			efd.CustomHandler.AddDataHandlers(ref efd);
			string file = Path.Combine(args[5], efd.CustomHandler.PopulatePreSamplingEdd(efd, efd.package, args[3], args[4]));
			efd.WriteXml(file, XmlWriteMode.IgnoreSchema);
			Console.WriteLine(file);
			return 0;
		}
	}
}
