// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the sensor utilities in the Tools menu and the device
// plug-ins (EDGE.Plugins.Devices.*.dll in Plugins\Devices beside the program) in the Devices menu, with the host's
// port settings dialog for a device plug-in.
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SyreRa.EDGE.Helpers;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		private static string ProgramFolder => Path.GetDirectoryName(typeof(Main).Assembly.Location);

		partial void AddSensorEntries(ToolStripMenuItem tools)
		{
			AddSensorUtilities(ProgramFolder);
		}

		/// <summary>Adds a Tools entry (and one in demo mode) for each sensor utility of the folder.</summary>
		public void AddSensorUtilities(string folder)
		{
			foreach (Sensor sensor in _sensorManager.LoadSensorUtilities(folder))
			{
				_menuTools.DropDownItems.Add(sensor.Name + " Utility...", null, (s, e) => OpenSensorUtility(sensor, false));
				_menuTools.DropDownItems.Add(sensor.Name + " Utility (Demo)...", null, (s, e) => OpenSensorUtility(sensor, true));
			}
		}

		/// <summary>Opens the sensor's utility with the selected tab as the receiver of its readings.</summary>
		private void OpenSensorUtility(Sensor sensor, bool demo)
		{
			_sensorManager.ShowSensorUtility(sensor, demo, GetSelectedITabForm() as IReceiverSensorData);
		}

		partial void AddDeviceEntries(ToolStripMenuItem devices)
		{
			string folder = Path.Combine(ProgramFolder, "Plugins", "Devices");
			if (Directory.Exists(folder))
				AddDevicePlugins(folder);
		}

		/// <summary>Adds a Devices entry for each device plug-in of the folder: its port opened or closed, and its port settings.</summary>
		public void AddDevicePlugins(string folder)
		{
			foreach (string file in Directory.GetFiles(folder, "EDGE.Plugins.Devices.*.dll").OrderBy(f => f))
			{
				Assembly plugin = Assembly.LoadFrom(file);
				Type values = plugin.GetType("EDGE.Plugins.Devices.ComCommunication.ComCommunicationValues");
				Type managerType = plugin.GetType("EDGE.Plugins.Devices.ComCommunication.CommManager");
				if (values == null || managerType == null)
					continue;
				object manager = managerType.GetProperty("CommManagerInstance").GetValue(null);
				string name = (string)values.GetProperty("DisplayName").GetValue(null);
				ToolStripMenuItem item = new ToolStripMenuItem(name, (Image)values.GetProperty("DisplayIcon").GetValue(null));
				ToolStripMenuItem connected = new ToolStripMenuItem("Connected");
				connected.Click += (s, e) =>
				{
					if ((bool)DevicePortSettings.Get(manager, "Connected"))
						managerType.GetMethod("ClosePort").Invoke(manager, null);
					else if (!(bool)managerType.GetMethod("OpenPort").Invoke(manager, null))
						MessageBoxHelper.ShowError((string)DevicePortSettings.Get(manager, "ErrorMessage"));
				};
				item.DropDownOpening += (s, e) => connected.Checked = (bool)DevicePortSettings.Get(manager, "Connected");
				item.DropDownItems.Add(connected);
				item.DropDownItems.Add("Settings...", null, (s, e) =>
				{
					using (DevicePortSettings dialog = new DevicePortSettings(manager, name))
						dialog.ShowDialog(this);
				});
				_menuDevices.DropDownItems.Add(item);
			}
		}
	}

	/// <summary>The port settings of a device plug-in's CommManager, saved through its Save().</summary>
	public partial class DevicePortSettings : Form
	{
		private readonly object _manager;
		private readonly ComboBox _port = new ComboBox { Name = "port" };
		private readonly ComboBox _baudRate = new ComboBox { Name = "baudRate" };
		private readonly ComboBox _parity = new ComboBox { Name = "parity", DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly ComboBox _stopBits = new ComboBox { Name = "stopBits", DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly ComboBox _dataBits = new ComboBox { Name = "dataBits", DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly TextBox _separator = new TextBox { Name = "separator" };
		private readonly ComboBox _readingType = new ComboBox { Name = "readingType", DropDownStyle = ComboBoxStyle.DropDownList };
		private readonly TextBox _mappings = new TextBox { Name = "mappings", Width = 400 };

		public DevicePortSettings(object manager, string name)
		{
			_manager = manager;
			Text = name + " Settings";
			ClientSize = new Size(560, 320);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			_port.Items.AddRange((string[])Call("GetSerialPortNames"));
			_port.Text = (string)Get(manager, "PortName");
			_baudRate.Items.AddRange(new object[] { "1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200" });
			_baudRate.Text = Get(manager, "BaudRate").ToString();
			_parity.Items.AddRange((string[])Call("GetParityNames"));
			_parity.SelectedItem = Get(manager, "Parity");
			_stopBits.Items.AddRange((string[])Call("GetStopBitsNames"));
			_stopBits.SelectedItem = Get(manager, "StopBits");
			_dataBits.Items.AddRange(new object[] { "5", "6", "7", "8" });
			_dataBits.SelectedItem = Get(manager, "DataBits").ToString();
			_separator.Text = (string)Get(manager, "Seperator");
			object readingType = Get(manager, "ReadingTypeValue");
			_readingType.Items.AddRange(Enum.GetNames(readingType.GetType()));
			_readingType.SelectedItem = readingType.ToString();
			_mappings.Text = Get(manager, "DataMappingList").ToString();

			int y = 12;
			foreach (Tuple<string, Control> row in new[] { Tuple.Create("Port", (Control)_port), Tuple.Create("Baud rate", (Control)_baudRate), Tuple.Create("Parity", (Control)_parity),
				Tuple.Create("Stop bits", (Control)_stopBits), Tuple.Create("Data bits", (Control)_dataBits), Tuple.Create("Separator", (Control)_separator),
				Tuple.Create("Reading type", (Control)_readingType), Tuple.Create("Column mappings", (Control)_mappings) })
			{
				Controls.Add(new Label { Text = row.Item1, Location = new Point(12, y + 3), AutoSize = true });
				row.Item2.Location = new Point(130, y);
				if (row.Item2 != _mappings)
					row.Item2.Width = 200;
				Controls.Add(row.Item2);
				y += 30;
			}
			Button ok = new Button { Name = "ok", Text = "OK", Location = new Point(370, y + 10) };
			Button cancel = new Button { Name = "cancel", Text = "Cancel", Location = new Point(455, y + 10), DialogResult = DialogResult.Cancel };
			ok.Click += (s, e) => Apply();
			Controls.Add(ok);
			Controls.Add(cancel);
			AcceptButton = ok;
			CancelButton = cancel;
		}

		internal static object Get(object manager, string property)
		{
			return manager.GetType().GetProperty(property).GetValue(manager);
		}

		private object Call(string method, params object[] args)
		{
			return _manager.GetType().GetMethod(method).Invoke(_manager, args);
		}

		private void Set(string property, object value)
		{
			_manager.GetType().GetProperty(property).SetValue(_manager, value);
		}

		/// <summary>Sets the plug-in's values and saves them; a value the port refuses is shown and the dialog stays.</summary>
		private void Apply()
		{
			try
			{
				if (_port.Text != (string)Get(_manager, "PortName") || !(bool)Get(_manager, "Connected"))
					Set("PortName", _port.Text);
				Set("BaudRate", int.Parse(_baudRate.Text));
				Set("Parity", _parity.SelectedItem);
				Set("StopBits", _stopBits.SelectedItem);
				Set("DataBits", int.Parse((string)_dataBits.SelectedItem));
				Set("Seperator", _separator.Text);
				PropertyInfo readingType = _manager.GetType().GetProperty("ReadingTypeValue");
				Set("ReadingTypeValue", Enum.Parse(readingType.PropertyType, (string)_readingType.SelectedItem));
				PropertyInfo mappingList = _manager.GetType().GetProperty("DataMappingList");
				object[] args = { _mappings.Text, null };
				mappingList.PropertyType.GetMethod("Parse").Invoke(null, args);
				Set("DataMappingList", args[1]);
				Call("Save");
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				Exception shown = ex is TargetInvocationException ? ex.InnerException : ex;
				MessageBoxHelper.ShowError(shown.Message);
			}
		}
	}
}
