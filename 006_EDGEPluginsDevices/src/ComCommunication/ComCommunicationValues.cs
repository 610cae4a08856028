using System.Drawing;
using EDGE.Plugins.Devices.Barcode_Scanner.Properties;

namespace EDGE.Plugins.Devices.ComCommunication
{
    public class ComCommunicationValues
    {
        /// <summary>
        /// Gets the display icon for the plugin
        /// </summary>
        public static Image DisplayIcon
        {
            get { return Resources.barcode_scanner; }
        }


        /// <summary>
        /// Gets the display name for the plugin.
        /// </summary>
        public static string DisplayName
        {
            get { return "Barcode Scanner"; }
        }

        /// <summary>
        /// Gets the plugin name, used for saving to the settings file.
        /// </summary>
        public static string SaveName
        {
            get { return "BarcodeScanner"; }
        }

        /// <summary>
        /// Looks at the 'ob' object that is passed in, then figures out what it wants as a value.
        /// </summary>
        public static void DisplayData(object ob, string scannedValue)
        {
            if (ob is SyreRa.EDGE.IRecieveBarcodeData)
                ((SyreRa.EDGE.IRecieveBarcodeData)ob).DisplayBarcodeData(scannedValue);
        }

        public static void Pause()
        {
        }
    }
}
