/*
 * Reads and flips the UppercaseKeyValues attribute of the open format's schema, and lets the
 * configuration dialog apply that change along with the live-data setting. SetEdits runs first: it
 * loads _edgeFormat, reads the current state with CheckUpperCaseKeyValue, sets the checkboxes and
 * records their load-time values. It closes the form early, setting _failLoad, when no format is
 * open, the format is zipped, or the Edd has unsaved changes. After the dialog returns OK,
 * GetEdits compares each checkbox with its recorded value and calls only the toggles whose setting
 * changed. ToggleUpperCaseKeyValues rewrites the schema (encrypted .xse or plain .xsd) and the
 * enum file, keeping backups and setting _formatReloadRequired so the format is reopened.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using MessageBox = SyreRa.EDGE.Helpers.MessageBoxHelper;
using SyreRa.EDP;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;
using SyreRa.EDGE.Helpers;
using SyreRa.EDGE.Forms;
using System.IO;

namespace EDGE_Configuration.Forms
{
    /// <summary>
    /// Provides the user the ability to modify common EDGE configuration values. This includes which
    /// tables have history turned on or off (via the format schema), which tables have quality tracking
    /// turned on or off (via the format schema), which Sample Types are system devices and which ones can
    /// be manually added into the system (via EDP), and whether or not EDGE holds locks or not (via the chk
    /// file).
    /// </summary>
    public partial class ConfigurationForm : System.Windows.Forms.Form, SyreRa.EDGE.IEdgeConfigTool
    {
        #region UTILITY METHODS
        /// <summary>
        /// Works in three phases: edits the schema text in memory, writes the schema back with a
        /// backup, then reorders the Y and N enumeration lines in the enum file.
        /// </summary>
        private void ToggleUpperCaseKeyValues(bool On)
        {
            string NameOfFormatSchema = System.IO.Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatFileNameActual);
            // The backup name is the full file name with "-backup" appended after the extension,
            // so "Lab.xse" gives "Lab.xse-backup".
            string backUpFormatSchemaName = System.IO.Path.Combine(_edgeFormat.FormatFolder, string.Format("{0}-backup", _edgeFormat.FormatFileNameActual));
            // The extension is lowercased so ".XSE" matches too. With any other extension, neither
            // switch case nor either write branch runs, but the enum-file phase below still does.
            string extension = System.IO.Path.GetExtension(NameOfFormatSchema).ToLower();
            System.IO.Stream xncUnEncrypted;
            string schemaText = null;
            List<string> file = new List<string>();

            switch (extension)
            {
                // The encrypted schema is decrypted whole into one string. Replace changes every
                // occurrence. If the attribute is absent, the text is unchanged but is still
                // re-encrypted and rewritten below.
                case ".xse":
                    xncUnEncrypted = System.IO.File.OpenRead(NameOfFormatSchema);
                    schemaText = Encryption.DecryptString(xncUnEncrypted);
                    xncUnEncrypted.Close();
                    xncUnEncrypted.Dispose();
                    if (On)
                    {
                        if (schemaText.Contains("msprop:UppercaseKeyValues=\"false\""))
                        {
                            //edit schemaText and update
                            schemaText = schemaText.Replace("msprop:UppercaseKeyValues=\"false\"", "msprop:UppercaseKeyValues=\"true\"");
                        }
                    }
                    else if (!On)
                    {
                        if (schemaText.Contains("msprop:UppercaseKeyValues=\"true\""))
                        {
                            //edit schemaText and update
                            schemaText = schemaText.Replace("msprop:UppercaseKeyValues=\"true\"", "msprop:UppercaseKeyValues=\"false\"");
                        }
                    }
                    break;
                // A plain schema is edited line by line. Only the first 20 lines are searched, and
                // only the first line that opens the element named after FormatName is edited
                // before the loop breaks.
                case ".xsd":
                    file = System.IO.File.ReadAllLines(NameOfFormatSchema).ToList();
                    if (!System.IO.File.Exists(NameOfFormatSchema))
                    {
                        return;
                    }
                    for (int i = 0; i < 20; i++)
                    {
                        if (file[i].Contains(string.Format("<xs:element name=\"{0}\"",_edgeFormat.FormatName)))
                        {
                            if (On)
                            {
                                if (file[i].Contains("msprop:UppercaseKeyValues"))
                                {
                                    if (file[i].Contains("msprop:UppercaseKeyValues=\"false\""))
                                    {
                                        file[i] = file[i].Replace("msprop:UppercaseKeyValues=\"false\"", "msprop:UppercaseKeyValues=\"true\"");
                                    }
                                }
                                else
                                {
                                    // When the attribute is missing, it is inserted right after
                                    // the element name. With FormatName "Lab", `<xs:element
                                    // name="Lab"` becomes `<xs:element name="Lab"
                                    // msprop:UppercaseKeyValues="true"`.
                                    file[i] = file[i].Replace(string.Format("<xs:element name=\"{0}\"", _edgeFormat.FormatName), string.Format("<xs:element name=\"{0}\" msprop:UppercaseKeyValues=\"true\"", _edgeFormat.FormatName));
                                }
                            }
                            else if (!On)
                            {
                                if (file[i].Contains("msprop:UppercaseKeyValues"))
                                {
                                    if (file[i].Contains("msprop:UppercaseKeyValues=\"true\""))
                                    {
                                        file[i] = file[i].Replace("msprop:UppercaseKeyValues=\"true\"", "msprop:UppercaseKeyValues=\"false\"");
                                    }
                                }
                                else
                                {
                                    file[i] = file[i].Replace(string.Format("<xs:element name=\"{0}\"", _edgeFormat.FormatName), string.Format("<xs:element name=\"{0}\" msprop:UppercaseKeyValues=\"false\"", _edgeFormat.FormatName));
                                }
                            }
                            break;
                        }
                    }
                    
                    break;

            }
            if(extension == ".xse")
            {
                // The edited text is written through a StreamWriter into memory. Flush and
                // resetting Position to 0 let EncryptStream read the whole text from the start.
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                System.IO.StreamWriter sw = new System.IO.StreamWriter(ms);
                sw.Write(schemaText);
                sw.Flush();
                ms.Position = 0;
                xncUnEncrypted = Encryption.EncryptStream(ms);
                try
                {
                    // The original is deleted and recreated from the encrypted stream. The backup
                    // is copied afterwards from the new file, so for .xse it holds the updated
                    // content.
                    System.IO.File.Delete(NameOfFormatSchema);
                    System.IO.FileStream encryptedFile = System.IO.File.Create(NameOfFormatSchema);
                    xncUnEncrypted.CopyTo(encryptedFile);
                    xncUnEncrypted.Close();
                    xncUnEncrypted.Dispose();
                    encryptedFile.Close();
                    encryptedFile.Dispose();

                    if (System.IO.File.Exists(backUpFormatSchemaName))
                    {
                        System.IO.File.Delete(backUpFormatSchemaName);
                    }
                    System.IO.File.Copy(NameOfFormatSchema, backUpFormatSchemaName);
                    // This flag makes GetEdits reopen the format once all toggles have run.
                    _formatReloadRequired = true;
                }
                catch (System.IO.IOException ez)
                {
                    // On an IO failure the user sees a save error, but execution carries on into
                    // the enum-file phase.
                    MessageBox.Show(My.Resources.msg_UnableToSaveData, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else if (extension == ".xsd")
            {
                try
                {
                    // For .xsd, the backup is copied from the file on disk before it is replaced,
                    // so it holds the previous content. The edited lines are already held in
                    // memory.
                    if (System.IO.File.Exists(backUpFormatSchemaName))
                    {
                        System.IO.File.Delete(backUpFormatSchemaName);
                        System.IO.File.Copy(NameOfFormatSchema, backUpFormatSchemaName);
                    }
                    else
                    {
                        System.IO.File.Copy(NameOfFormatSchema, backUpFormatSchemaName);
                    }
                    System.IO.File.Delete(NameOfFormatSchema);
                    System.IO.File.WriteAllLines(NameOfFormatSchema, file.ToArray());
                    _formatReloadRequired = true;
                }
                catch (System.IO.IOException ez)
                {
                    MessageBox.Show(My.Resources.msg_UnableToSaveData, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

            // The enum file is "<FormatName>-enum.xml" in the format folder. Once a line mentions
            // ConvertKeyFieldsToUpper, the flag stays set for every later line.
            string nameOfEnum = System.IO.Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatName + "-enum.xml");
            List<string> fileRaw = new List<string>();
            fileRaw = System.IO.File.ReadAllLines(nameOfEnum).ToList();
            int firstNumber = 0;
            int ySwap = 0;
            int nSwap = 0;
            bool isKeyFieldsToUpper = false;
            for (int i = 0; i < fileRaw.Count; i++)
            {
                if (fileRaw[i].Contains("ConvertKeyFieldsToUpper"))
                {
                    isKeyFieldsToUpper = true;
                }
                // Each later maxLength line moves firstNumber forward. Y and N enumeration lines
                // only count once such a line has been seen (firstNumber > 0).
                if (fileRaw[i].Contains("<xs:maxLength value=") && isKeyFieldsToUpper)
                {
                    firstNumber = i;
                }
                if (fileRaw[i].Contains("<xs:enumeration value=") && isKeyFieldsToUpper)
                {
                    if(firstNumber > 0)
                    {
                        if (fileRaw[i].Contains("<xs:enumeration value=\"Y\" />"))
                        {
                            ySwap = i;
                        }
                        else if (fileRaw[i].Contains("<xs:enumeration value=\"N\" />"))
                        {
                            nSwap = i;
                        }
                    }
                    
                }
                // The scan stops as soon as both a Y line and an N line have been recorded. Index
                // 0 counts as "not found".
                if (nSwap > 0 && ySwap > 0)
                {
                    break;
                }
            }
            if (On)
            {
                // nSwap > 0 with nSwap < ySwap implies both lines were found.
                if (nSwap > 0 && nSwap < ySwap)
                {
                    Swap(fileRaw,nSwap, ySwap);
                }
            }
            else
            {
                if (ySwap > 0 && ySwap < nSwap)
                {
                    Swap(fileRaw,nSwap, ySwap);
                }
            }
            // The enum backup uses the ".xmlbak" suffix and is copied from the unchanged file
            // before overwriting. The file is rewritten and the flags are set even when no swap
            // took place.
            string backUpEnumFile = System.IO.Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatName + "-enum.xmlbak");
            try
            {
                if (System.IO.File.Exists(backUpEnumFile))
                {
                    System.IO.File.Delete(backUpEnumFile);
                    System.IO.File.Copy(nameOfEnum, backUpEnumFile);
                }
                else
                {
                    System.IO.File.Copy(nameOfEnum, backUpEnumFile);
                }
                System.IO.File.Delete(nameOfEnum);
                System.IO.File.WriteAllLines(nameOfEnum, fileRaw.ToArray());
                _formatReloadRequired = true;
                _enumChanged = true;
            }
            catch (System.IO.IOException ez)
            {
                MessageBox.Show(My.Resources.msg_UnableToSaveData, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Returns the current UppercaseKeyValues setting from the schema. It returns false when
        /// the file is missing, the attribute is absent, or the extension is neither .xse nor .xsd.
        /// </summary>
        private bool CheckUpperCaseKeyValue()
        {
            string NameOfFormatSchema = System.IO.Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatFileNameActual);
            bool isChecked = false;
            List<string> file = new List<string>();
            if (!System.IO.File.Exists(NameOfFormatSchema))
            {
                return false;
            }
            string extension = System.IO.Path.GetExtension(NameOfFormatSchema).ToLower();

            switch (extension)
            {
                case ".xse":
                    //open and decrypt
                    System.IO.FileStream xncEncrypted = System.IO.File.OpenRead(NameOfFormatSchema);
                    string schemaText = Encryption.DecryptString(xncEncrypted);
                    if(schemaText.Contains("UppercaseKeyValues"))
                    {
                        // Only the first occurrence is read. Taking 28 characters from
                        // "UppercaseKeyValues=" (19 characters) leaves 9 for the quoted value,
                        // enough for "\"false\"". "true" is tested first.
                        int place = schemaText.IndexOf("UppercaseKeyValues=");
                        string textPart = schemaText.Substring(place, 28);
                        if (textPart.ToLower().Contains("true"))
                        {
                            isChecked = true;
                        }
                        else if (textPart.ToLower().Contains("false"))
                        {
                            isChecked = false;
                        }
                    }
                    xncEncrypted.Close();
                    xncEncrypted.Dispose();
                    break;
                case ".xsd":
                    file = System.IO.File.ReadAllLines(NameOfFormatSchema).ToList();
                    //i < 20 based on the format designer xsd files are always within 20 lines and for safety to not look across the entire format para its only 20 lines
                    //base on xml layout
                    for (int i = 0; i < 20; i++)
                    {
                        if (file[i].Contains(string.Format("<xs:element name=\"{0}\"", _edgeFormat.FormatName)))
                        {
                            string[] line = file[i].Split(' ');
                            for (int x = 0; x < line.Count(); x++)
                            {
                                if (line[x].Contains("UppercaseKeyValues"))
                                {
                                    if (line[x].Contains("true"))
                                    {
                                        isChecked = true;
                                        break;
                                    }
                                    else
                                    {
                                        isChecked = false;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    break;
            }
            return isChecked;
        }

        /// <summary>
        /// Exchanges two list entries in place, so the order of the two indexes does not matter.
        /// ToggleUpperCaseKeyValues uses it to reorder the Y and N lines.
        /// </summary>
        public static void Swap(List<string> list, int indexA, int indexB)
        {
            string tmp = string.Copy(list[indexA]);
            list[indexA] = string.Copy(list[indexB]);
            list[indexB] = string.Copy(tmp);
        }

        /// <summary>
        /// This will show the Edp Options Dialog (if the user has that form security right).
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void edpOptionsButton_Click(object sender, EventArgs e)
        {
            ((Form)Main.GetInstance().GetEdpOptions()).ShowDialog();
        }

        /// <summary>
        /// Sets the edits.
        /// </summary>
        private void SetEdits()
        {
            // Every early exit sets _failLoad and closes the form so that Execute returns false
            // without showing the dialog.
            _edgeFormat = Main.GetInstance().GetFormat();
            if (_edgeFormat == null)
            {
                MessageBox.Show(My.Resources.msg_FormatMustOpenForConfig);
                _failLoad = true;
                this.Close();
                return;
            }
            bool _edgeLiveData = CheckLiveDataInFormat();
            // Both states are read before the zip and unsaved-change checks, so the checkboxes are
            // filled even when loading then fails.
            bool _edgeUpperCaseKeyValues = CheckUpperCaseKeyValue();
            if (_edgeLiveData)
            {
                liveDataCheckBox.Checked = true;
            }
            else
            {
                liveDataCheckBox.Checked = false;
            }
            // The load-time value lets GetEdits write a setting only when the user actually
            // changed it.
            liveDatadefaultChecked = liveDataCheckBox.Checked;
            if (_edgeUpperCaseKeyValues)
            {
                upperCaseKeyValuesCheckBox.Checked = true;
            }
            else
            {
                upperCaseKeyValuesCheckBox.Checked = false;
            }
            upperCaseKeyValueDefaultChecked = upperCaseKeyValuesCheckBox.Checked;

            if (_edgeFormat.FormatZip)
            {
                MessageBox.Show(My.Resources.msg_UnableToEditIfFormatZip);
                _failLoad = true;
                this.Close();
                return;
            }

            if (_edgeFormat.Edd.HasChanges() || _edgeFormat.ForceSave)
            {
                MessageBox.Show(My.Resources.msg_MustSaveEddBeforeConfig);
                _failLoad = true;
                this.Close();
                return;
            }

            // The definition is loaded from the Edd file and Rvf for use while the dialog is open.
            // GetEdits disposes it, so SetEdits must have completed first.
            _eddFormat = new EddFormatDefinition();
            _eddFormat.Load(_edgeFormat.Edd.Filename, _edgeFormat.Rvf);
            DisplayForm();
            (this).WindowState = FormWindowState.Maximized;
        }

        /// <summary>
        /// Applies the dialog's changes: it disposes the Edd definition, toggles live data and
        /// uppercase keys only when they differ from their load-time values, then reopens the
        /// format if a save happened or a toggle set the reload flag.
        /// </summary>
        private void GetEdits()
        {
            _eddFormat.Dispose();
            _eddFormat = null;
            if(liveDataCheckBox.Checked != liveDatadefaultChecked)
            {
                if (liveDataCheckBox.Checked)
                {
                    ToggleLiveDateOnAndOff(true);
                }
                else if (!liveDataCheckBox.Checked)
                {
                    ToggleLiveDateOnAndOff(false);
                }
            }
            if(upperCaseKeyValuesCheckBox.Checked != upperCaseKeyValueDefaultChecked)
            {
                if (upperCaseKeyValuesCheckBox.Checked)
                {
                    ToggleUpperCaseKeyValues(true);
                }
                else if (!upperCaseKeyValuesCheckBox.Checked)
                {
                    ToggleUpperCaseKeyValues(false);
                }
            }

             //reloads the format
            if (_hasEverSaved || _formatReloadRequired)
            {
                // The busy cursor shows while ReopenFormat runs, and the arrow cursor is restored
                // afterwards.
                this.Cursor = System.Windows.Forms.Cursors.AppStarting;
                Main.GetInstance().ReopenFormat(true);
                this.Cursor = System.Windows.Forms.Cursors.Arrow;
            }
        }

        #endregion

        #region EDGE CONFIG TOOL METHODS

        /// <summary>
        /// Runs the config tool.
        /// </summary>
        /// <returns>True if the user "saved" in configuration tool, false otherwise.</returns>
        public bool Execute()
        {
            // The order matters: SetEdits loads the state and may fail, and isMigrate is cleared
            // before the dialog. Edits are applied only on OK, and ReopenFormat runs only if
            // isMigrate became true during the dialog.
            SetEdits();
            if (_failLoad)
                return false;
            //reset the format reload flag
            isMigrate = false;

            bool showForm = (ShowDialog() == System.Windows.Forms.DialogResult.OK);
            if (showForm)
            {
                GetEdits();
                if(isMigrate)
                {
                    ReopenFormat();
                }
            }
            return showForm;
        }

        #endregion

        /// <summary>
        /// Releases the designer-created components when disposing is true, then lets the base form
        /// release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
