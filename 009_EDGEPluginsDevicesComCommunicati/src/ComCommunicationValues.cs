/*
 * Supplies static display metadata for the range-finder device and forwards scanned values to any
 * object implementing the receiver interface, ignoring every other object.
 */
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using EDGE.Plugins.Devices.Range_Finder;

namespace EDGE.Plugins.Devices.ComCommunication
{
    public class ComCommunicationValues //this class allows the device to communicate to EDGE via the interface
    {
        public static Image DisplayIcon //display icon
        { get { return Range_Finder.Properties.Resources.range_finder; } }

        public static string DisplayName // name
        { get { return ("Range Finder"); } }

        public static string SaveName // class name
        { get { return ("RangeFinder"); } }

        public static void DisplayData(object ob, string scannedValue)
        {

            // The "as" cast yields null for a null or non-matching object, so the call is skipped
            // silently instead of throwing.
            SyreRa.EDGE.IRecieveRangeFinderData FinderDevice = ob as SyreRa.EDGE.IRecieveRangeFinderData;
            if (FinderDevice != null)
            { FinderDevice.DisplayData(scannedValue); }
        }

        public static void Pause()
        {
            // Blocks the calling thread for 1000 milliseconds, which is one second.
            Thread.Sleep(1000);
        }
    }

}
