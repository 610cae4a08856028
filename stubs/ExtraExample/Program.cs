// Stand-in for a caller of the 004 library calls that nothing in the program reaches: an example that runs each on the
// user's input and prints or shows the result. containers: COC.COCContainerForm on an EDD, then saves the EDD; watch:
// Helpers.MonitorFolder; gps: GPSControler/GPSPoint; filters: InfragisticsHelper.FiltersToString/ApplyFiltersFromString.
using System;
using System.Data;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using SyreRa.EDGE.Extra;
using SyreRa.EDGE.Extra.COC;
using SyreRa.EDGE.Extra.Helpers;
using SyreRa.EDP;

namespace ExtraExample
{
	public static class Program
	{
		public static int Main(string[] args)
		{
			string verb = args.Length > 0 ? args[0] : "";
			if (verb == "containers" && args.Length == 3)
				return Containers(args[1], args[2]);
			if (verb == "watch" && args.Length == 2)
				return Watch(args[1]);
			if (verb == "gps" && args.Length <= 2)
				return Gps(args.Length == 2 ? int.Parse(args[1]) : 5);
			if (verb == "filters" && args.Length >= 6 && (args.Length - 3) % 3 == 0)
				return Filters(args);
			Console.Error.WriteLine("usage: ExtraExample.exe containers <edd.xml> <format.xsd>");
			Console.Error.WriteLine("       ExtraExample.exe watch <folder>");
			Console.Error.WriteLine("       ExtraExample.exe gps [seconds]");
			Console.Error.WriteLine("       ExtraExample.exe filters <edd.xml> <table> <column> <Operator> <value> [<column> <Operator> <value>...]");
			return 2;
		}

		/// <summary>Shows the EDD's samples with their containers; the dialog's Close writes the edits back, then the EDD is saved.</summary>
		private static int Containers(string eddFile, string formatFile)
		{
			EddFormatDefinition efd = EddFormatDefinition.Load(formatFile, Path.ChangeExtension(formatFile, ".rvf"));
			SyreRa.EDP.IO.XmlFile.LoadFile(eddFile, efd);
			efd.AcceptChanges();
			DataTable reference = efd.package.Tables["rt_spm_container"];
			UltraDropDown containerCodes = new UltraDropDown();
			containerCodes.SetDataBinding(new DataView(reference).ToTable(false, "container_code", "remark"), null);
			containerCodes.ValueMember = containerCodes.DisplayMember = "container_code";
			using (COCContainerForm form = new COCContainerForm(efd, reference, containerCodes, efd.CommentIndicator[0]))
			{
				form.StartPosition = FormStartPosition.CenterScreen;
				form.ShowDialog();
			}
			efd.WriteXml(eddFile, XmlWriteMode.IgnoreSchema);
			Console.WriteLine("saved " + eddFile);
			return 0;
		}

		/// <summary>Prints the path of each file created or changed in the folder, once, until ENTER.</summary>
		private static int Watch(string folder)
		{
			MonitorFolder monitor = new MonitorFolder(Path.GetFullPath(folder));
			monitor.FolderUpdate += (s, e) => Console.WriteLine(monitor.ReturnFilePaths()[e.FileTotal - 1]);
			Console.WriteLine("watching " + monitor.FolderPath + " (ENTER ends)");
			Console.ReadLine();
			return 0;
		}

		/// <summary>Starts the GPS controller, waits the given seconds for a fix and prints the current location.</summary>
		private static int Gps(int seconds)
		{
			GPSControler gps = new GPSControler();
			gps.PositionChanged = (s, e) => Console.WriteLine("fix");
			gps.Active = true;
			Thread.Sleep(seconds * 1000);
			GPSPoint point = gps.currentLocation;
			Console.WriteLine(point.LocationName + ": lat " + point.Lat + ", long " + point.Long + ", altitude " + point.Altitude + ", stamp " + point.Stamp.ToString("s") + ", valid " + gps.validLocation);
			gps.Active = false;
			return 0;
		}

		/// <summary>Sets the filters given on a grid of the EDD table, copies them as text onto a second grid, prints both texts and shows both grids.</summary>
		private static int Filters(string[] args)
		{
			DataSet edd = new DataSet();
			edd.ReadXml(args[1]);
			DataTable table = edd.Tables[args[2]];
			Form form = new Form { Text = "Filters", Width = 1000, Height = 500, StartPosition = FormStartPosition.CenterScreen };
			UltraGrid source = new UltraGrid { Dock = DockStyle.Left, Width = 490, DataSource = table };
			UltraGrid target = new UltraGrid { Dock = DockStyle.Fill, DataSource = table.Copy() };
			form.Controls.Add(target);
			form.Controls.Add(source);
			for (int i = 3; i < args.Length; i += 3)
				source.DisplayLayout.Bands[0].ColumnFilters[args[i]].FilterConditions.Add((FilterComparisionOperator)Enum.Parse(typeof(FilterComparisionOperator), args[i + 1]), args[i + 2]);
			string text = InfragisticsHelper.FiltersToString(source);
			Console.WriteLine("left:  " + text);
			InfragisticsHelper.ApplyFiltersFromString(target, text);
			Console.WriteLine("right: " + InfragisticsHelper.FiltersToString(target));
			Application.Run(form);
			return 0;
		}
	}
}
