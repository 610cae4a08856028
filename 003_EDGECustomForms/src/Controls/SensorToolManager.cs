using SyreRa.Common;
using SyreRa.EDGE;
using SyreRa.EDGE.Data;
using SyreRa.EDGE.Forms;
using Infragistics.Win.UltraWinToolbars;
using System;
using System.Collections.Generic;
using System.Linq;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// This EDGE forms helper class manages a collection of sensor favorite tools
    /// visible in the user interface.
    /// </summary>
    public class SensorToolManager
    {
        /// <summary>
        /// Prefix shared by every per-sensor button key; the click handler and the rebuild both
        /// match on it, so the dropdown key also starts with it and is removed from the toolbar on
        /// each rebuild.
        /// </summary>
        private const string KEY_SENSOR = "sensor_";
        private const string KEY_SENSOR_DROPDOWN = "sensor_dropdown";
        private DataTableProxyMulti _resultTable;
        private UltraToolbarsManager _ultraToolbarsManager;
        private UltraToolbar _toolbar;
        private int _index;
        public EventHandler SensorClicked;

        public SensorToolManager(DataTableProxyMulti resultTable, UltraToolbarsManager ultraToolbarsManager, UltraToolbar toolbar, int index)
        {
            _resultTable = resultTable;
            _ultraToolbarsManager = ultraToolbarsManager;
            _toolbar = toolbar;
            _index = index;

            SetupTools(resultTable, ultraToolbarsManager, toolbar, index);

            // Both subscriptions are never removed, so this object lives as long as the sensor
            // manager and the toolbars manager.
            Main.GetInstance().GetSensorManager().FavoriteSensorListChanged += SensorToolManager_FavoriteSensorListChanged;
            ultraToolbarsManager.ToolClick += ultraToolbarsManager_ToolClick;
        }

        void ultraToolbarsManager_ToolClick(object sender, ToolClickEventArgs e)
        {
            // The dropdown key also passes this check; its name part, "dropdown", only matches a
            // sensor with that name.
            if (e.Tool.Key.StartsWith(KEY_SENSOR))
            {
                string sensorName = e.Tool.Key.Substring(KEY_SENSOR.Length);

                // FirstOrDefault returns null when no favourite matches, for example when a favourite
                // was removed before the buttons were rebuilt, so the null check below skips that
                // case.
                SensorActionsFavorite ret = Main.GetInstance().GetSensorManager().GetFavoriteSensorActions().FirstOrDefault(x => x.Sensor.Name.Equals(sensorName));

                if (ret != null)
                {
                    // Copied into a local because the action call takes the data by ref.
                    IReceiverSensorData sourceData = _resultTable;
                    Main.GetInstance().GetSensorManager().PerformSensorAction(ref ret, ref sourceData);

                    if (SensorClicked != null)
                        SensorClicked(this, new EventArgs());
                }
            }
        }

        void SensorToolManager_FavoriteSensorListChanged(object sender)
        {
            SetupTools(_resultTable, _ultraToolbarsManager, _toolbar, _index);
        }

        /// <summary>
        /// Creating the object sets up the buttons and wires its events; the caller keeps the
        /// result to listen to SensorClicked.
        /// </summary>
        public static SensorToolManager SetupSensorTools(DataTableProxyMulti resultTable, UltraToolbarsManager ultraToolbarsManager, UltraToolbar toolbar, int index)
        {
            return new SensorToolManager(resultTable, ultraToolbarsManager, toolbar, index);
        }

        private void SetupTools(SyreRa.EDGE.Data.DataTableProxyMulti resultTable, UltraToolbarsManager ultraToolbarsManager, UltraToolbar toolbar, int index)
        {
            // Ensure tools manager and toolbar are not null before we modify them
            if (ultraToolbarsManager != null && toolbar != null && resultTable != null)
            {
                // Events stay off while tools are removed and re-added so the toolbar does not
                // raise tool events mid-rebuild; they must be switched back on below.
                ultraToolbarsManager.EventManager.AllEventsEnabled = false;

                // Remove all existing sensors in the toolbar
                for (int i = toolbar.Tools.Count - 1; i >= 0; i--)
                {
                    if (toolbar.Tools[i].Key.StartsWith(KEY_SENSOR))
                        toolbar.Tools.Remove(toolbar.Tools[i]);
                }

                // An index outside 0..Count falls back to appending at the end, so a stale index
                // after removals cannot throw.
                int currentIndex = index >= 0 && index <= toolbar.Tools.Count ? index : toolbar.Tools.Count;

                // Add back sensors based on the favorites
                List<SensorActionsFavorite> actions = Main.GetInstance().GetSensorManager().GetFavoriteSensorActions();
                ToolsCollection coll = toolbar.Tools;

                // If we have more than one sensor favorite we need to display everything
                // as a dropdown menu
                if (actions.Count > 1)
                {
                    // Add the sensors dropdown to the manager if it does not already exist
                    if (!ultraToolbarsManager.Tools.Exists(KEY_SENSOR_DROPDOWN))
                    {
                        PopupMenuTool sensorDropdownTool = new PopupMenuTool(KEY_SENSOR_DROPDOWN);
                        sensorDropdownTool.SharedProps.Caption = "Sensors";
                        sensorDropdownTool.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;
                        sensorDropdownTool.InstanceProps.IsFirstInGroup = true;
                        ultraToolbarsManager.Tools.Add(sensorDropdownTool);
                    }
                    
                    // Add the sensors dropdown to our toolbar at the current index
                    toolbar.Tools.InsertTool(currentIndex, KEY_SENSOR_DROPDOWN);

                    // Set the active sensor tools collection to the dropdowns child tools collection
                    // and then clear it to remove any existing sensors.
                    coll = (ultraToolbarsManager.Tools[KEY_SENSOR_DROPDOWN] as PopupMenuTool).Tools;
                    // Clearing the popup's child list keeps favourites that were removed from
                    // lingering in the menu after a rebuild.
                    coll.Clear();

                    // Ensure after clearing the active collection that we are setting the
                    // index to the first item
                    currentIndex = 0;
                }

                // Loop through all sensors and attach them to the collection or
                // to the dropdown depending on if we need to use the dropdown or not
                foreach (SensorActionsFavorite fav in actions)
                {
                    string key = KEY_SENSOR + fav.Sensor.Name;

                    // Add the sensor to the ultratoolbars manager if it does not already exist
                    if (!ultraToolbarsManager.Tools.Exists(key))
                    {
                        ButtonTool sensorTool = new ButtonTool(key);
                        sensorTool.SharedProps.Caption = fav.Sensor.Name;
                        sensorTool.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText;
                        // Inside this loop actions.Count is at least one, so this branch never
                        // runs.
                        if (actions.Count == 0)
                            sensorTool.InstanceProps.IsFirstInGroup = true;
                        ultraToolbarsManager.Tools.Add(sensorTool);
                    }

                    // Add the sensor to the correct collection --> either the toolbar tools
                    // collection or the dropdown child tools collection
                    coll.InsertTool(currentIndex, key);
                }

                ultraToolbarsManager.EventManager.AllEventsEnabled = true;
            }
        }
    }
}
