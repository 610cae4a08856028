using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using System.Data;
using System.Drawing;

using SyreRa.EDP;
using SyreRa.EDGE;
using SyreRa.EDGE.Extra;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Extra.Helpers;
using System.IO;

using System.Windows.Forms;

using EDGE.CustomForms.Model;
using EDGE.CustomForms.Forms.Dialogs;

namespace EDGE.CustomForms.Helpers
{   
    /// <summary>
    /// Helper methods for common form actions
    /// </summary>
    public class Forms
    {
        // column name for location code on chooser
        private const string COLUMN_SYS_LOC_CODE = "sys_loc_code";
        #region task stuff

        /// <summary>
        /// returns the selected task if it is a task, otherwise shows the task selector form
        /// </summary>
        /// <param name="format"></param>
        /// <param name="selectedTask"></param>
        /// <returns></returns>
        public static bool CheckTask(Format format, out Task selectedTask)
        {
            // Cleared first so every early return leaves the out parameter null rather than
            // unassigned.
            selectedTask = null;
            bool eddTaskCodeRequired = OptionsEdge.GetInstance().EddTaskCodeRequired;//need task ?

            selectedTask = Main.GetInstance().GetTaskChooser().GetTask();
            // When the option does not require a task, a null task still returns true, so callers
            // must accept a null task on success.
            if (eddTaskCodeRequired && selectedTask == null)
            {
                List<Task> taskList = Main.GetInstance().GetTaskChooser().GetTasks();
                // The chooser's own task list is passed by reference, so a task created in the
                // selector may be added to that list.
                selectedTask = TaskHelper.SelectOrCreate(ref format, true, "Please select or create a task first.", true,  ref taskList);
                if (selectedTask == null)
                {//cant continue with out a task
                    return false;
                }                   
            }
            return true;
        }

        public static bool CheckLocationTask(Format format, DataRow locationRow, out Task selectedTask, bool isSpmRow = false)
        {
            selectedTask = null;

            // Validation happens before any task lookup, so a missing location never opens the
            // task selector.
            if (locationRow == null)
            {
                MessageBox.Show("Please select or create a location");
                return false;
            }

            // A DBNull and an empty code are both rejected, since later filters match rows by this
            // code.
            if (locationRow.IsNull(COLUMN_SYS_LOC_CODE) || string.IsNullOrEmpty(locationRow[COLUMN_SYS_LOC_CODE].ToString()))
            {
                MessageBox.Show("Location row must have a valid sys_loc_code");
                return false;
            }

            bool eddTaskCodeRequired = OptionsEdge.GetInstance().EddTaskCodeRequired;//need task ?

            selectedTask = Main.GetInstance().GetTaskChooser().GetTask();
            
            // For an SPM row the task selector is not opened, even when a task code is required.
            if (eddTaskCodeRequired && !isSpmRow && selectedTask == null)
            {
                List<Task> taskList = Main.GetInstance().GetTaskChooser().GetTasks();
                selectedTask = TaskHelper.SelectOrCreate(ref format, true, "Please select or create a task first.", true,  ref taskList);
                if (selectedTask == null)
                {//cant continue with out a task
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Takes the first file named logo with any extension from the Plugins/Forms folder beside
        /// the format file; with no match the picture box is left unchanged.
        /// </summary>
        public static void SetupLogoPictureBox(Format format, PictureBox pictureBox)
        {
            // Load company logo
            string logoFolder = Path.Combine(Path.Combine(Path.GetDirectoryName(format.FormatFileName), "Plugins"), "Forms");
            string[] fl = Directory.Exists(logoFolder) ? Directory.GetFiles(logoFolder, "logo.*") : new string[0];
            if (fl.Length > 0)
                pictureBox.ImageLocation = fl[0];
        }
        #endregion

        #region column chooser option saving
        public static void ColumnChooserSaving(UserOptions userOptions, string savingName)
        {
            
        }
        #endregion

        #region chooser stuff

        //takes a dataview of locations and trys to find next avaliable location going down ranked by the sort
        //will loop back
        //requires the base format, dataview of locations, the column name for the location code, the next location table name, the current location code
        //returns the next avaliable data row location
        
        /// <summary>
        /// finds the next avaliable location at or after the passed in location in dictated by the sort
        /// </summary>
        /// <param name="format"></param>
        /// <param name="locationsView"></param>
        /// <param name="columnSysLocCode"></param>
        /// <param name="tableName"></param>
        /// <param name="currentSysLocCode"></param>
        /// <param name="searchParam"></param>
        /// <returns></returns>
        public static DataRow FindNextLocation(Format format, DataView locationsView, string columnSysLocCode, string tableName, string currentSysLocCode, int searchParam = 0)
        {
            // Stays null when the view is empty or the current code never appears in it.
            DataRow foundRow = null;

            // iterate through the data view of location
            foreach (DataRowView locationRow in locationsView)
            {  
                // when set to one searches for the provided row
                if (searchParam == 1)
                {
                    // this is a copy of how it is done in the figure out location open override
                    string searchText = string.Format("{0} = '{1}'", columnSysLocCode, locationRow.Row[columnSysLocCode].ToString().Replace("'", "''"));
                    // Quotes in the code are doubled so the filter expression stays valid.
                    if (((DataSet)format.Edd).Tables[tableName].Select(searchText).Count() == 0)
                    {
                        foundRow = locationRow.Row;

                        // set to so search loop will exit right away
                        searchParam = 3;
                        break;
                    }
                }
                // when set to two grabs the next location
                else if (searchParam == 2)
                {
                    foundRow = locationRow.Row;
                    searchParam = 3;
                    break;
                }
                
                // Matching rows raise searchParam after the checks above, so a match only affects
                // the rows that follow it.
                if (locationRow.Row[columnSysLocCode].Equals(currentSysLocCode))
                {
                    //found anoter copy of the current location in the data view (there could be multiple)
                    //now search for the location without data or the location after (does not check if location dosent have data)
                    searchParam++;  
                }                    
            }

            // if locations are found after at the beginning but no locations are found in the data view past the current
            // loop though looking for a blank location
            if (searchParam > 0 && searchParam < 3)
            {
                // Each wrap passes the current code again and raises the count, so the recursion
                // ends after at most a couple of passes.
                foundRow = FindNextLocation(format, locationsView, columnSysLocCode, tableName, currentSysLocCode, searchParam);
            }

            return foundRow;
        }

        public static List<DataRow> FindLocationsToCreate(IWin32Window owner, Format format, IApplicationComponentLocationChooser locationChooser, string locationTable, string locationSort, string tableName)
        {
            List<DataRow> rowsToAdd = new List<DataRow>();

            // Rows whose code starts with the comment indicator are filtered out of this view.
            DataView locations = GetLocationDataView(((DataSet)format.Edd).Tables[locationTable], locationSort, format);

            if (locations.Count == 0)
            {
                // An empty list is returned after the error message.
                MessageBox.Show(owner, "No locations avaliable", "Location Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else if (locations.Count == 1)
            {
                // A single location is used directly, without checking whether it already has
                // data.
                rowsToAdd.Add(locations[0].Row);
            }
            else
            {
                bool locationsSelected = false;
                // When the chooser filters by selection, only selected locations are searched and
                // the Selected choice is left out of the dialog.
                if (locationChooser.FilterBySelection && locationChooser.GetSelectedLocations().Count > 0)
                {
                    rowsToAdd = FindAvaliableLocation(format, locationChooser.GetSelectedLocations(), COLUMN_SYS_LOC_CODE, tableName);
                    locationsSelected = true;
                }
                else
                {
                    rowsToAdd = FindAvaliableLocation(format, locations, COLUMN_SYS_LOC_CODE, tableName);
                }

                // The prompt is skipped only when exactly one free location is found and it is
                // either from the selection or already selected.
                if (rowsToAdd.Count != 1 || (!locationsSelected && !locationChooser.GetSelectedLocations().Contains(rowsToAdd[0])))
                {
                    int locationsAdded = -1;

                    string numberOfLocationsText = "all locations";

                    // The wording changes only when more than one free location is found. With
                    // zero found, All falls back to every location in the view.
                    if (rowsToAdd.Count() > 1)
                        numberOfLocationsText = "all locations without data";

                    if (locationsSelected)
                    {
                        Dictionary<string, int> locationOpenOptions = new Dictionary<string, int>() { { "All", 1 }, { "Next", 2 }, { "Cancel", -1 } };

                        locationsAdded = MessageDialog.Show(owner, "Create data for " + numberOfLocationsText + " or next avaliable by rank?", "Data Creation", locationOpenOptions);
                    }
                    else
                    {
                        Dictionary<string, int> locationOpenOptions = new Dictionary<string, int>() { { "All", 1 }, { "Next", 2 }, { "Selected", 3 }, { "Cancel", -1 } };

                        locationsAdded = MessageDialog.Show(owner, "Create data for " + numberOfLocationsText + ", next avaliable by rank or current selected?", "Data Creation", locationOpenOptions);
                    }

                    if (locationsAdded == 1)
                    {
                        if (rowsToAdd.Count == 0)
                            foreach (DataRowView row in locations)
                                rowsToAdd.Add(row.Row);
                    }
                    else if (locationsAdded == 2)
                    {
                        // Next keeps the first free location in rank order; with none free it
                        // takes the top-ranked location.
                        if (rowsToAdd.Count == 0)
                        {
                            if (locations.Count > 0)
                                rowsToAdd.Add(locations[0].Row);
                        }
                        else
                            rowsToAdd.RemoveRange(1, rowsToAdd.Count() - 1);
                    }
                    else if (locationsAdded == 3)
                        rowsToAdd = locationChooser.GetSelectedLocations();
                    else
                        rowsToAdd.Clear();
                }
            }

            return rowsToAdd;
        }

        /// <summary>
        /// returns a list of datarows that are not in use in the database
        /// </summary>
        /// <param name="format"></param>
        /// <param name="locationsView"></param>
        /// <param name="columnSysLocCode"></param>
        /// <param name="tableName"></param>
        /// <returns></returns>
        public static List<DataRow> FindAvaliableLocation(Format format, DataView locationsView, string columnSysLocCode, string tableName)
        {
            List<DataRow> availableLocations = new List<DataRow>();

            foreach (DataRowView locationRow in locationsView)
            {
                // Quotes in the code are doubled so the filter expression stays valid.
                string searchText = string.Format("{0} = '{1}'", columnSysLocCode, locationRow.Row[columnSysLocCode].ToString().Replace("'", "''"));

                // A location counts as available only when no row in the target table has its
                // code.
                if (((DataSet)format.Edd).Tables[tableName].Select(searchText).Count() == 0)
                    availableLocations.Add(locationRow.Row);
            }

            return availableLocations;
        }

        public static List<DataRow> FindAvaliableLocation(Format format, List<DataRow> locations, string columnSysLocCode, string tableName)
        {
            List<DataRow> availableLocations = new List<DataRow>();

            foreach (DataRow locationRow in locations)
            {
                string searchText = string.Format("{0} = '{1}'", columnSysLocCode, locationRow[columnSysLocCode].ToString().Replace("'", "''"));

                if (((DataSet)format.Edd).Tables[tableName].Select(searchText).Count() == 0)
                    availableLocations.Add(locationRow);
            }

            return availableLocations;
        }

        public static DataView GetLocationDataView(DataTable locationTable, string sortColumn, Format format, List<string> locationsToSearch = null)
        {
            // The sort sets the order that FindNextLocation and Next follow, for example rank.
            DataView dv = new DataView(locationTable); //use this to sort by rank
            dv.Sort = sortColumn;

            // The first column is taken as the location code column for the comment filter, while
            // the selection filter uses the fixed sys_loc_code name.
            string sysLocCodeColumn = locationTable.Columns[0].ColumnName;

            // Keeps rows with a null code and drops codes starting with the first comment
            // indicator character. For example, with '#' as the indicator, a code like "#MW-1" is
            // hidden.
            StringBuilder filterBuilder = new StringBuilder(string.Format("((Isnull({0},'Null Column') = 'Null Column') or {0} NOT LIKE '{1}*')", sysLocCodeColumn, format.Edd.CommentIndicator[0].ToString()));

            // additional filtering based on selected locations
            if (locationsToSearch != null && locationsToSearch.Count > 0)
            {
                StringBuilder sysLocCodeFilter = new StringBuilder();
                foreach (string sysLocCode in locationsToSearch)
                {
                    if (sysLocCodeFilter.Length > 0)
                        sysLocCodeFilter.Append(" or ");

                    sysLocCodeFilter.Append(string.Format("{0} = '{1}'", COLUMN_SYS_LOC_CODE, sysLocCode.Replace("'", "''")));
                }

                // The selected codes are joined with OR and ANDed onto the comment filter, so both
                // must pass.
                filterBuilder.Append(string.Format(" and ({0})", sysLocCodeFilter.ToString()));
            }

            dv.RowFilter = filterBuilder.ToString();

            return dv;
        }
        #endregion

        #region dialog stuff

        /// <summary>
        /// shows an input dialog and then adds a location based on the factual key, done by hand to remove the edg definition column restrictions (cannot depend on a location table being in the edg definition)
        /// </summary>
        /// <param name="format"></param>
        /// <param name="locationTable"></param>
        /// <param name="sysloccodeColumn"></param>
        /// <param name="font"></param>
        /// <returns></returns>
        public static bool CreateLocationDialog(IWin32Window owner, Format format, string locationTable, string sysloccodeColumn, Font font)
        {
            bool updated = false;

            // The column caption is used in every prompt so the messages match the form's labels.
            string caption = format.Config.GetColumnCaption(locationTable, sysloccodeColumn);

            string returnValue = string.Empty;
            if (DialogResult.OK == InputDialog.Show(owner, string.Format("Enter a new {0}", caption), "New Location", string.Empty, font, out returnValue))
            {
                if (!string.IsNullOrEmpty(returnValue))
                {
                    // Quotes are doubled only for this duplicate check; the value is stored
                    // unchanged.
                    if (((DataSet)format.Edd).Tables[locationTable].Select(string.Format("{0} = '{1}'", sysloccodeColumn, returnValue.Replace("'", "''"))).Length == 0)
                    {
                        // Only the code column is set, and the row is added without default values
                        // or a row ID.
                        DataRow newRow = ((DataSet)format.Edd).Tables[locationTable].NewRow();
                        newRow[sysloccodeColumn] = returnValue;
                        ((DataSet)format.Edd).Tables[locationTable].Rows.Add(newRow);
                        updated = true;
                    }
                    else
                    {
                        MessageBox.Show(owner, string.Format("{0} alread exists", caption), "Error", MessageBoxButtons.OK);
                    }
                }
                else
                {
                    MessageBox.Show(owner, string.Format("{0} cannot be empty", caption), "Error", MessageBoxButtons.OK);
                }
            }

            return updated;
        }
        #endregion
    }

    /// <summary>
    /// class is needed to allow it to be referenced from embedded aliases as it is a class not a struct
    /// </summary>
    public class GridSizer : SyreRa.EDGE.Extra.Helpers.GridSizer { }
}
