// Stand-in for the host program's open format (SyreRa.EDGE.Format): where the format lives and its configuration,
// as the configuration tool reads them.
using System.IO;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class Format
	{
		private FormatConfig _config;

		/// <summary>Opens the format whose schema is the given file, with its reference values (&lt;FormatName&gt;.rvf beside it).</summary>
		public static Format Open(string formatFile)
		{
			return new Format { Edd = EddFormatDefinition.Load(formatFile, Path.ChangeExtension(formatFile, ".rvf")) };
		}

		/// <summary>The format's reference values.</summary>
		public EddPackage Rvf => Edd.package;

		/// <summary>The format's name: the name of its schema file without the extension.</summary>
		public string FormatName => Edd.Name;

		/// <summary>The folder of the format schema.</summary>
		public string FormatFolder => Path.GetDirectoryName(Edd.Filename);

		/// <summary>The file name of the format schema as found on disk (.xsd, or .xse when encrypted).</summary>
		public string FormatFileNameActual => Path.GetFileName(Edd.Filename);

		/// <summary>True when the format was opened from a zip file (it cannot be configured then).</summary>
		public bool FormatZip { get; set; }

		/// <summary>True when the EDD must be saved before anything else.</summary>
		public bool ForceSave { get; set; }

		/// <summary>The format's configuration, read from &lt;FormatFolder&gt;/&lt;FormatName&gt;_Config.xml.</summary>
		public FormatConfig Config => _config ?? (_config = new FormatConfig(Path.Combine(FormatFolder, FormatName + "_Config.xml")));

		/// <summary>The user settings (SyreRa.Common.CurrentUser) are read from settings.xml on every call, so nothing is cached here.</summary>
		public static void RefreshCurrentUser()
		{
		}
	}
}
