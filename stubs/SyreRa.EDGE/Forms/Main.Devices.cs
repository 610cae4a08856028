// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the singleton and the members the device plug-ins call.
namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		private static Main _instance;
		private object _selectedITabForm;
		private Format _format;
		private readonly ucLocationChooserList _locationChooser = new ucLocationChooserList();
		private readonly ucIntelligentBar _intelligentBar = new ucIntelligentBar();

		public static Main GetInstance()
		{
			if (_instance == null)
				_instance = new Main();
			return _instance;
		}

		public object GetSelectedITabForm()
		{
			return _selectedITabForm;
		}

		public void SetSelectedITabForm(object tabForm)
		{
			_selectedITabForm = tabForm;
		}

		public Format GetFormat()
		{
			return _format;
		}

		public void SetFormat(Format format)
		{
			_format = format;
		}

		public ucLocationChooserList GetLocationChooser()
		{
			return _locationChooser;
		}

		public ucIntelligentBar GetIntelligentBar()
		{
			return _intelligentBar;
		}
	}
}
