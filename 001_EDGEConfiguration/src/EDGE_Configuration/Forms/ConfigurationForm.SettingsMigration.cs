/*
 * Migrates an older EDGE installation into this configuration tool. It also handles creating enum
 * types, the EDP export panel and switching the live-data block in Format.xsd on and off.
 * migrateSettingsAndFormat drives the migration: it asks for a folder, finds the settings file
 * with folderTraverser, and hands it to MigrateSettings. MigrateSettings then calls
 * MigrateSettingsFile, which copies the file over the tool's settings.xml and applies the 6.3, 6.4
 * and 6.5 steps in that order according to the file's version attribute. After that, EDP option
 * XML files and RVF files are copied, and the config and enum files found are passed to the merge
 * routines. These members share the form's _edgeFormat, _enumSchema and the save and reload flags.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MessageBox = SyreRa.EDGE.Helpers.MessageBoxHelper;
using System.Xml;
using System.Xml.Schema;

using SyreRa.EDGE;
using SyreRa.EDGE.BaseForms;
using SyreRa.EDGE.Forms;
using SyreRa.EDGE.Helpers;

using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;

namespace EDGE_Configuration.Forms
{
    /// <summary>
    /// Defines the ConfigurationForm class.
    /// </summary>
    /// <remarks>
    /// The ConfigurationForm provides a user interface to create and update
    /// EDGE Format templates.
    /// </remarks>
    public partial class ConfigurationForm : Form, IEdgeConfigTool
    {
        /// <summary>
        /// Replaces the top-level files of the new EDP folder with the .xml files from the old one.
        /// It does nothing if the old folder is missing. Any exception is swallowed, so a partial
        /// copy can happen with no message; the success message appears only when every step
        /// completes.
        /// </summary>
        private void MigrateEdpOptions(string oldEdpOptionsPath, string newEdpOptionsPath)
        {
            
            try
            {
                var oldDir = new DirectoryInfo(oldEdpOptionsPath);
                if (!oldDir.Exists) return;

                var newDir = new DirectoryInfo(newEdpOptionsPath);
                // The destination must exist before its files are listed, so it is created first.
                if (!Directory.Exists(newEdpOptionsPath))
                    Directory.CreateDirectory(newEdpOptionsPath);
                var oldEdps = oldDir.GetFiles();

                var newFolderFiles = newDir.GetFiles();
                // Every top-level file already in the destination is deleted first, so afterwards
                // it holds only the XML files copied from the old folder; subfolders are not
                // touched.
                foreach (var f in newFolderFiles)
                {
                    f.Delete();
                }

                foreach (var edp in oldEdps)
                {
                    var destFile = Path.Combine(newEdpOptionsPath, edp.Name);
                    // The extension is lower-cased before comparing, so "Options.XML" is copied
                    // too; the copy overwrites any file of the same name.
                    var isXml = string.Equals(edp.Extension.ToLower(), ".xml");
                    if (!isXml) continue;
                    edp.CopyTo(destFile, true);
                }

                MessageBox.Show(@"EDP options migrate successful.", @"Success");

            }
            catch
            {
                // ignored
            }
        }

        /// <summary>
        /// Copies top-level .rvf files from the source folder into the destination, creating the
        /// destination when needed. A missing source folder returns quietly. Exceptions are
        /// swallowed, so copying stops silently at the first failure.
        /// </summary>
        private void CopyRvfFiles(string RvfSource, string RvfDest)
        {

            try
            {
                var oldDir = new DirectoryInfo(RvfSource);
                if (!oldDir.Exists) return;

                var oldRvfs = oldDir.GetFiles();
                var oldSubFolders = oldDir.GetDirectories();
                if (!Directory.Exists(RvfDest))
                    Directory.CreateDirectory(RvfDest);
                foreach (var rvf in oldRvfs)
                {
                    var destFile = Path.Combine(RvfDest, rvf.Name);
                    var isRvf = string.Equals(rvf.Extension.ToLower(), ".rvf");
                    if (!isRvf) continue;
                    // An existing destination file is kept as one backup generation: for "a.rvf",
                    // any old "a.rvf.bak" is deleted, "a.rvf" is renamed to "a.rvf.bak", and then
                    // the new file is copied in. The delete is needed because File.Move throws
                    // when its target exists.
                    if (File.Exists(destFile))
                    {
                        if (File.Exists(destFile + ".bak")) File.Delete(destFile + ".bak");
                        File.Move(destFile, destFile + ".bak");
                    }
                    // CopyTo is called without overwrite and succeeds because any existing file
                    // was moved aside just above.
                    rvf.CopyTo(destFile);
                }
            }
            catch
            {
                // ignored
            }
        }

        /// <summary>
        /// The version is read from the chosen file before anything is copied, and every migration
        /// step then works on the copy placed next to the entry assembly. Each step whose threshold
        /// is above the version runs, lowest first. For example, version 6.3 skips the 6.3 step and
        /// runs 6.4 and 6.5, while 0 (missing or unreadable) runs all three. Returns false if a
        /// step fails or anything throws.
        /// </summary>
        private bool MigrateSettingsFile(string settingsFilename)
        {
            double versionNumber = this.GetVersionNumber(settingsFilename);
            bool retVal = true;
            string xmlPath = "settings.xml";

            string edgeConfigToolPath = Path.Combine(Path.GetDirectoryName(Assembly.GetEntryAssembly().Location), xmlPath);
            try
            {
                // The old format name has to be read from the source file before the tool's
                // settings file is replaced. A load failure here throws and is turned into false
                // by the catch below.
                string oldFormatName = GetOldFormatName(settingsFilename);
                // Create .old file and delete actual file from config tool.
                if (File.Exists(edgeConfigToolPath + ".old"))
                    File.Delete(edgeConfigToolPath + ".old");
                // The current settings.xml is kept as settings.xml.old before it is deleted. When
                // the chosen file already is the tool's own settings file, it is neither deleted
                // nor copied onto itself. The string comparison is ordinal, so two spellings of
                // one path count as different.
                if (File.Exists(edgeConfigToolPath))
                    File.Copy(edgeConfigToolPath, edgeConfigToolPath + ".old");
                if (File.Exists(edgeConfigToolPath) && !settingsFilename.Equals(edgeConfigToolPath))
                    File.Delete(edgeConfigToolPath);
                // Move settings file to config tool directory.
                if (!settingsFilename.Equals(edgeConfigToolPath))
                    File.Copy(settingsFilename, edgeConfigToolPath);

                // The && short-circuits, so once one step returns false the later migration
                // methods are skipped.
                if (versionNumber < 6.3)
                    retVal = retVal && this.MigrateSettingsFile6_3(edgeConfigToolPath);

                // The old format name lets the 6.4 step rename node ids that still carry it.
                if (versionNumber < 6.4)
                    retVal = retVal && this.MigrateSettingsFile6_4(edgeConfigToolPath, oldFormatName);
                if (versionNumber < 6.5)
                {
                    retVal = retVal && this.MigrateSettingsFile6_5(edgeConfigToolPath);
                    // This namespace text replacement runs whenever the version is below 6.5, even
                    // if the 6.5 step was skipped or failed. It changes every occurrence in the
                    // raw text, including attribute values and element names.
                    string text = File.ReadAllText(edgeConfigToolPath);
                    text = text.Replace("EDGE.CustomForms", "SyreRa.EDGE.BaseForms");
                    File.WriteAllText(edgeConfigToolPath, text);
                }
            }
            catch
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// Returns the root element's version attribute parsed as a double, using the current
        /// culture's number format. Any failure yields 0: an unloadable file, a missing attribute
        /// (null reference) or an unparsable value.
        /// </summary>
        private double GetVersionNumber(string settingsFilename)
        {
            try
            {
                var myDoc = new XmlDocument();
                myDoc.Load(settingsFilename);
                return double.Parse(myDoc.DocumentElement.GetAttributeNode("version").Value);
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Handles three kinds of input. An empty string (no settings file found) asks whether to
        /// pick one by hand, and No returns false. Null asks for overwrite confirmation and then
        /// shows a file dialog, where cancelling either returns false. Any other path is migrated
        /// directly. The result of MigrateSettingsFile is discarded, so true only means a file was
        /// passed to it.
        /// </summary>
        private bool MigrateSettings(string settingsFilename)
        {
            var settingsFilenameForUser = "";
            var migrateSettings = new OpenFileDialog
            {
                Filter = "Template files (*.xml)|*.xml|All files (*.*)|*.*",
                FilterIndex = 1,
                Title = My.Resources.msg_SelectSettingsFile,
                Multiselect = false
            };
            if (settingsFilename != null && settingsFilename.Equals(string.Empty))
            {
                var dialogResult = MessageBox.Show(My.Resources.msg_SettingsNotFound,
                    My.Resources.Title_Warning, MessageBoxButtons.YesNo);
                // Clearing the path sends the flow into the manual-selection branch below.
                settingsFilename = null;
                if (dialogResult != DialogResult.Yes)
                {
                    return false;
                }
            }
            if (settingsFilename == null)
            {
                if (MessageBox.Show(My.Resources.msg_SettingsOverwritten,
                                My.Resources.Title_Warning,
                                MessageBoxButtons.OKCancel) != DialogResult.OK)
                {
                    return false;
                }
                if (migrateSettings.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
                settingsFilenameForUser = migrateSettings.FileName;
                this.MigrateSettingsFile(settingsFilenameForUser);
            }
            else
            {
                this.MigrateSettingsFile(settingsFilename);
            }
            return true;
        }

        /// <summary>
        /// Brings a settings file to 6.4 in four steps. It renames tab entries in FormatTabOrder
        /// values with the 6.4 map, and renames the old format-name prefix in node ids when it
        /// differs from the current format. It then removes the EDGEFormatFile node and sets
        /// version="6.4". Errors are shown to the user and return false.
        /// </summary>
        private bool MigrateSettingsFile6_4(string settingsFilename, string oldFormatName)
        {
            // This runs outside the try, so a failure here goes to the caller's catch in
            // MigrateSettingsFile.
            string formatName = Main.GetInstance().GetFormat().FormatName;
            try
            {
                #region Migrating the settings.xml file
                XmlDocument myDoc = new XmlDocument();
                myDoc.Load(settingsFilename);
                // Both spellings of the Main element name are searched, so files using either
                // capitalisation are updated.
                XmlNodeList nodes = myDoc.DocumentElement.SelectNodes("//Syrera.EDGE.Forms.Main/Node[contains(@id,'FormatTabOrder')]|//SyreRa.EDGE.Forms.Main/Node[contains(@id,'FormatTabOrder')]");
                if (nodes.Count > 0)
                {
                    UpdateTabNamesInFormatNode(nodes, listChangedTabNames6_4());
                }

                if (oldFormatName != null && !oldFormatName.Equals(formatName))
                {
                    // The trailing "|" limits matches to ids where the old name is followed by a
                    // separator, as in "OldName|MRURVF".
                    XmlNodeList extraNodes = myDoc.DocumentElement.SelectNodes("//Node[contains(@id, '" + oldFormatName + "|')]");
                    if (extraNodes.Count > 0)
                    {
                        UpdateFormatNameInNodes(extraNodes, formatName, oldFormatName);
                    }
                }
                //- remove FormatFile key
                RemoveFormatFileNode(myDoc.DocumentElement);
                XmlElement root = myDoc.DocumentElement;
                // An existing version attribute is reused; one is added only when the root has
                // none.
                XmlAttribute attrib = myDoc.DocumentElement.Attributes["version"];
                if (attrib == null)
                {
                    attrib = myDoc.CreateAttribute("version");
                    myDoc.DocumentElement.Attributes.Append(attrib);
                }
                attrib.Value = "6.4";
                myDoc.Save(settingsFilename);
                return true;
                #endregion
            }
            catch (Exception m)
            {
                MessageBoxHelper.ShowError(My.Resources.msg_Migrate64Failed + m.Message);
            }
            return false;
        }

        /// <summary>
        /// Brings a settings file to 6.3: it removes the EDGEFormatFile node and appends
        /// version="6.3". Attributes.Append replaces an existing attribute of the same name. The
        /// success message is shown here even though later steps may still run and fail.
        /// </summary>
        private bool MigrateSettingsFile6_3(string filename)
        {
            try
            {
                var myDoc = new XmlDocument();
                myDoc.Load(filename);
                this.RemoveFormatFileNode(myDoc.DocumentElement);
                var root = myDoc.DocumentElement;
                var attrib = myDoc.CreateAttribute("version");
                attrib.Value = "6.3";
                root.Attributes.Append(attrib);
                myDoc.Save(filename);
                MessageBox.Show(My.Resources.msg_SettingsMigrateSuccess, My.Resources.Title_Notice, MessageBoxButtons.OK);
                return true;
            }
            catch (Exception m)
            {
                // The failure message includes the exception text, and the method returns false so
                // the caller skips the later steps.
                MessageBox.Show(My.Resources.msg_Migrate63Failed + m.Message, My.Resources.Title_Notice, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return false;
        }

        /// <summary>
        /// Brings a settings file to 6.5. It applies the 6.4 tab-name map again to FormatTabOrder
        /// values and removes the EDGEFormatFile node. It then sets version="6.5". Entries already
        /// renamed stay as they are unless a new name is itself a key in the map. Errors are
        /// swallowed and reported only through the false result.
        /// </summary>
        private bool MigrateSettingsFile6_5(string settingsFilename)
        {
            try
            {
                var myDoc = new XmlDocument();
                myDoc.Load(settingsFilename);
                var nodes = myDoc.DocumentElement.SelectNodes("//Syrera.EDGE.Forms.Main/Node[contains(@id,'FormatTabOrder')]|//SyreRa.EDGE.Forms.Main/Node[contains(@id,'FormatTabOrder')]");
                if (nodes.Count > 0)
                {
                    this.UpdateTabNamesInFormatNode(nodes, this.listChangedTabNames6_4());
                }
                //- remove FormatFile key
                this.RemoveFormatFileNode(myDoc.DocumentElement);
                var root = myDoc.DocumentElement;
                var attrib = myDoc.DocumentElement.Attributes["version"];
                if (attrib == null)
                {
                    attrib = myDoc.CreateAttribute("version");
                    myDoc.DocumentElement.Attributes.Append(attrib);
                }
                attrib.Value = "6.5";
                myDoc.Save(settingsFilename);
                return true;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Removes only the first matching node. The leading "//" searches the whole document that
        /// owns the element, not just that element's subtree.
        /// </summary>
        private void RemoveFormatFileNode(XmlElement xmlElement)
        {
            var remNode = xmlElement.SelectNodes("//Syrera.EDGE.Forms.Main/Node[@id='EDGEFormatFile']|//SyreRa.EDGE.Forms.Main/Node[@id='EDGEFormatFile']");
            if (remNode.Count == 0) return;
            remNode[0].ParentNode.RemoveChild(remNode[0]);
        }

        /// <summary>
        /// Marks a config file as version 6.4 and applies the tab renames. For each old-to-new
        /// pair, the first ITab/name equal to the old key is renamed. When there is none, a new
        /// ITab with name, caption and visible children is appended to the root, and the tab is
        /// registered in _edgeFormat.Config. Loading happens outside the try, so a load error
        /// reaches the caller. The file is saved even after a caught exception, so changes made
        /// before the failure are kept.
        /// </summary>
        private bool MigrateConfigFile6_4(string configFile)
        {
            bool retVal = true;
            var myDoc = new XmlDocument();
            myDoc.Load(configFile);
            var root = myDoc.DocumentElement;
            var attrib = myDoc.CreateAttribute("version");
            attrib.Value = "6.4";
            root.Attributes.Append(attrib);
            Dictionary<string, string> listChangedTabNames = listChangedTabNames6_4();
            try
            {
                foreach (var item in listChangedTabNames)
                {
                    // The key is matched against the exact text of a name element, and only the
                    // first match is renamed.
                    var nodes = myDoc.DocumentElement.SelectNodes("//ITab/name[text()='" + item.Key + "']");
                    if (nodes.Count > 0)
                    {
                        nodes[0].InnerText = item.Value;
                    }
                    else
                    {
                        XmlElement parentNode = myDoc.DocumentElement["ITab"];
                        // The new ITab is always created and appended at the end of the root
                        // element.
                        parentNode = myDoc.CreateElement("ITab");
                        myDoc.DocumentElement.AppendChild(parentNode);
                        XmlElement childNodeName = myDoc.CreateElement("name");
                        XmlElement childNodeCaption = myDoc.CreateElement("caption");
                        XmlElement childNodeVisible = myDoc.CreateElement("visible");
                        XmlText textNameValue = myDoc.CreateTextNode((item.Value).ToString());
                        XmlText textCaptionValue = myDoc.CreateTextNode((item.Key).ToString());
                        // The visible value is the lower-cased string form of the tab's
                        // availability from the in-memory config.
                        XmlText texVisibility = myDoc.CreateTextNode((_edgeFormat.Config.GetTabAvaliablility(item.Value)).ToString().ToLower());
                        parentNode.AppendChild(childNodeName);
                        parentNode.AppendChild(childNodeCaption);
                        parentNode.AppendChild(childNodeVisible);
                        childNodeName.AppendChild(textNameValue);
                        childNodeCaption.AppendChild(textCaptionValue);
                        childNodeVisible.AppendChild(texVisibility);
                        // The in-memory config gets the same tab, keyed by the new name with the
                        // old name as its caption.
                        _edgeFormat.Config.UpdateTabConfig(item.Value, item.Key, _edgeFormat.Config.GetFormTitleCaption(item.Value.ToString()), _edgeFormat.Config.GetTabAvaliablility(item.Value), _edgeFormat.Config.GetTabHoleTypes(item.Value));
                    }
                }

            }
            catch (Exception m)
            {
                retVal = false;
                MessageBoxHelper.ShowError(My.Resources.msg_Migrate64Failed + m.Message);
            }
            myDoc.Save(configFile);
            return retVal;
        }

        /// <summary>
        /// Migrate Settings File From 6.4 format to 6.5 format.
        /// Used for config migration tool.
        /// </summary>
        public void migrateSettingsAndFormat()
        {
            string filename = "";
            string fileSelected = null;
            string configSelected = null;
            string settingsSelected = null;
            bool migrateFormatSettings = false;
            bool fromdialog = false;
            // With no format loaded, SetEdits is tried first and a failed load aborts. fromdialog
            // records this case so ReopenFormat runs at the end.
            if (_edgeFormat == null)
            {
                SetEdits();
                if (_failLoad)
                    return;
                fromdialog = true;
            }
            var folderSelect = new FolderBrowserDialog();
            folderSelect.Description = "Select EDGE folder";
            if (folderSelect.ShowDialog() == DialogResult.OK)
            {
                filename = folderSelect.SelectedPath;
                // folderTraverser returns a path, an empty string (nothing found) or null (listing
                // failed or selection cancelled), and MigrateSettings handles each case
                // differently.
                settingsSelected = folderTraverser(filename, ConfigSpecification.Settings);
                migrateFormatSettings = MigrateSettings(settingsSelected);
                // Formats\EDP is preferred over EDP at the top level, and only the first folder
                // found is migrated. The target is an EDP folder next to the executable.
                if (Directory.Exists(Path.Combine(filename, "Formats", "EDP")))
                {
                    MigrateEdpOptions(Path.Combine(filename, "Formats", "EDP"), Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "EDP"));
                }
                else if (Directory.Exists(Path.Combine(filename, "EDP")))
                {
                    MigrateEdpOptions(Path.Combine(filename, "EDP"), Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "EDP"));
                }
                // The format is fetched again from Main after settings migration; its FormatFolder
                // is the destination for the RVF files.
                this._edgeFormat = Main.GetInstance().GetFormat();
                // Path.Combine with a single-element array returns that element unchanged.
                CopyRvfFiles(Path.Combine(filename, "Formats", "EDGE"), Path.Combine(new string[] { _edgeFormat.FormatFolder }));
                // Short-circuit: the confirmation is shown only when MigrateSettings returned
                // true.
                if (migrateFormatSettings && DialogResult.Yes == MessageBox.Show(My.Resources.msg_ConfirmMigrate, My.Resources.Title_SettingsMigration, MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                {
                    // Yes searches Formats\EDGE under the folder already chosen; No asks for a
                    // different format folder.
                    if (DialogResult.Yes == MessageBox.Show(My.Resources.msg_ConfirmMigrateSameDirectory, My.Resources.Title_SettingsMigration, MessageBoxButtons.YesNo))
                    {
                        #region custom format
                        var folderpath = Path.Combine(filename, "Formats\\EDGE");
                        configSelected = folderTraverser(folderpath, ConfigSpecification.Config);
                        fileSelected = folderTraverser(folderpath, ConfigSpecification.Enum);
                        #endregion
                    }
                    else
                    {
                        var fd = new FolderBrowserDialog();
                        fd.Description = My.Resources.msg_SelectFormatFolder;
                        if (fd.ShowDialog() == DialogResult.OK)
                        {
                            configSelected = folderTraverser(fd.SelectedPath, ConfigSpecification.Config);
                            fileSelected = folderTraverser(fd.SelectedPath, ConfigSpecification.Enum);
                        }
                        else
                        {
                            // Cancelling the folder choice refreshes the user and reopens the
                            // format, then returns without setting DialogResult or isMigrate.
                            Main.GetInstance().RefreshCurrentUser();
                            ReopenFormat();
                            return;
                        }
                    }

                    // The enum file is merged before the config file. A missing file or failure on
                    // one is reported and does not stop the other.
                    if (fileSelected != null && (!(fileSelected.Equals(string.Empty))))
                    {
                        try
                        {
                            initializeEnumMerge(fileSelected);
                        }
                        catch (Exception m)
                        {
                            // The exception message is appended to the resource text, and the
                            // selected path is formatted in.
                            MessageBox.Show(string.Format(My.Resources.msg_EnumMigrateFailed + ": " + m.Message, fileSelected));
                        }
                    }
                    else
                    {
                        MessageBox.Show(My.Resources.msg_EnumFileNotFound);
                    }

                    if (configSelected != null && (!(configSelected.Equals(string.Empty))))
                    {

                        try
                        {
                            initializeConfigMerge(configSelected);
                        }
                        catch (Exception)
                        {
                            MessageBox.Show(string.Format(My.Resources.msg_ConfigMigrateFailed, configSelected));
                        }
                    }
                    else
                    {
                        MessageBox.Show(My.Resources.msg_ConfigFileNotFound);
                    }
                    // Setting the form's DialogResult closes it when it was shown modally;
                    // isMigrate records that a migration ran.
                    DialogResult = DialogResult.OK;
                    Main.GetInstance().RefreshCurrentUser();
                    this.isMigrate = true;
                    if (fromdialog)
                    {
                        ReopenFormat();
                    }

                }
            }
        }

        /// <summary>
        /// Finds the file matching the spec's wildcard (*Config.xml, *enum.xml or *settings.xml) in
        /// the top level of the folder. One match returns its full path; none returns an empty
        /// string. If listing throws, for example because the folder is missing, it returns null.
        /// With several matches, for example "A_Config.xml" and "B_Config.xml", the user picks one.
        /// Cancelling or a choice rejected by formatComparer yields null.
        /// </summary>
        private string folderTraverser(string folderPath, ConfigSpecification specification)
        {
            DirectoryInfo d = new DirectoryInfo(folderPath);
            string fileCheckString = "";
            string fileSelectPath = null;
            if (specification == ConfigSpecification.Config)
            {
                fileCheckString = "*Config.xml";
            }
            if (specification == ConfigSpecification.Enum)
            {
                fileCheckString = "*enum.xml";
            }
            if (specification == ConfigSpecification.Settings)
            {
                fileCheckString = "*settings.xml";
            }
            FileInfo[] fArray = null;
            try
            {
                fArray = d.GetFiles(fileCheckString);
            }
            catch
            {
                return null;
            }
            if (fArray.Length > 1)
            {
                MessageBox.Show(My.Resources.msg_MoreThan1TypeFileFound, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                var fileSelect = new OpenFileDialog();
                fileSelect.Filter = "Template files (*.xml)|*.xml|All files (*.*)|*.*";
                fileSelect.FilterIndex = 1;
                fileSelect.Title = string.Format(My.Resources.msg_SelectAFile, specification.ToString());
                fileSelect.Multiselect = false;
                fileSelect.InitialDirectory = folderPath;
                // The dialog's choice is kept only when formatComparer accepts it for this
                // specification.
                if (fileSelect.ShowDialog() == DialogResult.OK && formatComparer(fileSelect.FileName, specification))
                {
                    fileSelectPath = fileSelect.FileName;
                }
            }
            else if (fArray.Length == 1)
            {
                fileSelectPath = fArray[0].FullName;
            }
            else
            {
                fileSelectPath = string.Empty;
            }
            return fileSelectPath;
        }

        /// <summary>
        /// Each node's id is split on "|", every segment exactly equal to the old name is replaced,
        /// and the parts are rejoined. For example, with old "Old" and new "New", "Old|MRURVF|1"
        /// becomes "New|MRURVF|1". A "|" is appended after every part and the last one is cut off,
        /// so the separator count is unchanged.
        /// </summary>
        private void UpdateFormatNameInNodes(XmlNodeList extraNodes, string formatName, string oldFormatName)
        {
            foreach (XmlNode node in extraNodes)
            {
                var attrib = node.Attributes["id"];
                var val = attrib.Value.Split('|');
                var val1 = string.Empty;
                for (var i = 0; i < val.Count(); i++)
                {
                    if (val[i].Equals(oldFormatName))
                    {
                        val1 = val1 + formatName + "|";
                    }
                    else
                    {
                        val1 = val1 + val[i] + "|";
                    }
                }
                attrib.Value = val1.Substring(0, val1.Length - 1);
            }
        }

        /// <summary>
        /// Takes the first Format node whose id contains "MRURVF" and returns the id's part before
        /// the first "|". For example, "Sample|MRURVF1" gives "Sample". Returns null when no such
        /// node exists; Split always yields at least one element, so the length check passes
        /// whenever a node is found.
        /// </summary>
        private string GetOldFormatName(string settingsFilename)
        {
            string formatName = null;
            XmlDocument myDoc = new XmlDocument();
            // A load failure throws to the caller, where MigrateSettingsFile turns it into false.
            myDoc.Load(settingsFilename);
            var nodes = myDoc.DocumentElement.SelectNodes("//Syrera.EDGE.Format/Node[contains(@id,'MRURVF')]|//SyreRa.EDGE.Format/Node[contains(@id,'MRURVF')]");
            if (nodes.Count > 0)
            {
                var tempSplit = nodes[0].Attributes["id"].Value.Split('|');
                if (tempSplit.Count() > 0)
                {
                    formatName = tempSplit[0];
                }
            }

            return formatName;
        }

        /// <summary>
        /// Each node's value attribute is a "|"-separated tab list, and entries found in the map
        /// are replaced by their new names. For example, with map {"A":"B"}, "A|C" becomes "B|C". A
        /// node without a value attribute throws, and the calling step's catch handles it.
        /// </summary>
        private void UpdateTabNamesInFormatNode(XmlNodeList nodes, Dictionary<string, string> listChangedTabNames)
        {
            foreach (XmlNode node in nodes)
            {
                XmlAttribute attrib = node.Attributes["value"];
                string[] val = attrib.Value.Split('|');
                string s = "";
                string val1 = "";
                foreach (string s1 in val)
                {
                    if (listChangedTabNames.Keys.Contains(s1))
                    {
                        val1 = listChangedTabNames[s1];
                    }
                    else
                    {
                        val1 = s1;
                    }
                    s = s + val1 + "|";
                }
                // At least one part is always appended with a trailing "|", so this strips that
                // final separator.
                if (s.Length > 0)
                {
                    s = s.Substring(0, s.Length - 1);
                }
                attrib.Value = s;
            }
        }

        /// <summary>
        /// Adds a new enum section. It asks for a name (the 64 is passed to the dialog) and then a
        /// maximum length, with an empty length defaulting to "64". Cancelling either prompt
        /// returns. The length must be all digits and at most 255. The name checks each show their
        /// own message, so several can appear together. A valid entry becomes an xs:string simple
        /// type with a maxLength facet, added to _enumSchema and to the Enum branch of the category
        /// tree.
        /// </summary>
        private void newButton_Click(object sender, EventArgs e)
        {
            var enumName = string.Empty;
            var lengthOfEnum = string.Empty;
            var proceed = true;
            if (DialogResult.OK == QuestionDialog.ShowQuestionDialog(My.Resources.Title_EnumName, My.Resources.msg_EnterNewEnumSectionName, ref enumName, 64))
            {
                if (DialogResult.OK ==
                    QuestionDialog.ShowQuestionDialog(My.Resources.Title_EnumSectionLength,
                                                      My.Resources.msg_MaxValueLength,
                                                      ref lengthOfEnum, 0))
                {
                    if (lengthOfEnum.Equals(string.Empty))
                        lengthOfEnum = "64";
                }
                else
                {
                    return;
                }
            }
            else
            {
                return;
            }
            // Any non-digit character rejects the length at once; the default makes an empty
            // string impossible here.
            foreach (var t in lengthOfEnum)
            {
                if (t < '0' || t > '9')
                {
                    proceed = false;
                    MessageBox.Show(My.Resources.msg_EnumMustBeInt, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                proceed = true;
            }
            // For example, "300" is rejected and "0" or "255" is accepted.
            if (int.Parse(lengthOfEnum) > 255)
            {
                MessageBox.Show(My.Resources.msg_EnumMustBeInRange, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // These name checks do not return; "xml a", for instance, shows both the xml and the
            // space messages before the final condition stops it.
            if (enumName.ToLower().StartsWith("xml"))
            {
                MessageBox.Show(My.Resources.msg_EnumCannotStartWithXml, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                proceed = false;
            }
            if (enumName.ToLower().Contains(" "))
            {
                MessageBox.Show(My.Resources.msg_EnumCannotContainSpaces, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                proceed = false;
            }
            // The first character must be an ASCII letter, so an empty name also fails here.
            if (!Regex.IsMatch(enumName, "^[a-zA-Z]"))
            {
                MessageBox.Show(My.Resources.msg_EnumMustStartWithChar, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                proceed = false;
            }
            if (proceed && lengthOfEnum != string.Empty && enumName != string.Empty)
            {
                var simpleType = new XmlSchemaSimpleType();
                simpleType.Name = enumName;
                var restriction = new XmlSchemaSimpleTypeRestriction();
                restriction.BaseTypeName = new
                        XmlQualifiedName("string",
                                         "http://www.w3.org/2001/XMLSchema");
                var maxlength = new XmlSchemaMaxLengthFacet();

                maxlength.Value = lengthOfEnum;
                restriction.Facets.Add(maxlength);
                simpleType.Content = restriction;
                // The type is added to the schema before the tree node, so a duplicate tree key
                // must undo it.
                _enumSchema.Items.Add(simpleType);
                var newEnum = new UltraTreeNode("Enum_" + simpleType.Name, simpleType.Name);
                newEnum.Tag = simpleType;
                try
                {
                    // The tree key is "Enum_" plus the name; the catch treats an ArgumentException
                    // from Add as an already existing enum.
                    _categoryUltraTree.Nodes["Enum"].Nodes.Add(newEnum);
                }
                catch (ArgumentException)
                {
                    MessageBox.Show(My.Resources.msg_EnumExist, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    _enumSchema.Items.Remove(simpleType);
                    return;
                }
                // Both flags mark unsaved work: a general save and a changed enum schema.
                _saveRequired = true;
                _enumChanged = true;
            }
        }

        private void disableLocationsCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Every toggle writes the setting and saves the config immediately.
            this._edgeFormat.Config.EdpExport_DisableLocationLoading = disableLocationsCheckBox.Checked;
            this._edgeFormat.Config.Save();
        }


        /// <summary>
        /// Logic to close the EDP Export section
        /// </summary>
        private void CloseEdpExportSection()
        {
            // The panel stays visible and is only disabled.
            this._edpexportPanel.Enabled = false;
        }

        /// <summary>
        /// Logic to open the EDP Export section
        /// </summary>
        private void DisplayEdpExportSection()
        {
            this._edpexportPanel.BringToFront();
            this._edpexportPanel.Enabled = true;
            // Location loading can be switched only when the location table in Edd has an
            // edge_update_yn column. This method never re-enables the checkbox, though it still
            // shows the saved value.
            if (!this._edgeFormat.Edd.Tables[this._edgeFormat.FormatInfo.GetLocationTableKey()].Columns.Contains("edge_update_yn"))
            {
                this.disableLocationsCheckBox.Enabled = false;
            }
            this.disableLocationsCheckBox.Checked = _edgeFormat.Config.EdpExport_DisableLocationLoading;
        }

        private void liveMode_selectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Reports whether the live block in Plugins\Format.xsd is active. A missing file gives
        /// false. Lines after a "Live Begin" marker are scanned: the first one containing "&lt;!--"
        /// means the block is commented out (false), and the first other non-blank line means it is
        /// active (true). With no marker, or only blank lines after it, the result is true.
        /// </summary>
        private bool CheckLiveDataInFormat()
        {
            string formatFilePath = Path.Combine(_edgeFormat.FormatFolder, "Plugins", "Format.xsd");
            var fileLines = new List<string>();

            if (!File.Exists(formatFilePath))
                return false;

            fileLines = File.ReadAllLines(formatFilePath).ToList();

            for (int i = 0; i < fileLines.Count; i++)
            {
                if (fileLines[i].Contains("<!--Live Begin-->"))
                {
                    for (int j = i + 1; j < fileLines.Count; j++)
                    {
                        if (fileLines[j].Contains("<!--"))
                        {
                            return false;
                        }
                        else if (!string.IsNullOrWhiteSpace(fileLines[j]))
                        {
                            return true;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Switches the live block in Plugins\Format.xsd. Turning it on removes the comment-open
        /// and comment-close marker lines after "Live Begin". Turning it off wraps the block
        /// between the Live Begin and Live End markers in a comment. The previous file is then kept
        /// as FormatBackup.xsd, Format.xsd is rewritten, and a format reload is flagged. Reading
        /// happens outside the try, so a read failure reaches the caller.
        /// </summary>
        private void ToggleLiveDateOnAndOff(bool On)
        {
            string formatFilePath = Path.Combine(_edgeFormat.FormatFolder, "Plugins", "Format.xsd");
            string formatBackupFilePath = Path.Combine(_edgeFormat.FormatFolder, "Plugins", "FormatBackup.xsd");
            var fileLines = new List<string>();
            var liveFilteredLines = new List<string>();

            fileLines = File.ReadAllLines(formatFilePath).ToList();

            if (On)
            {
                for (int i = 0; i < fileLines.Count; i++)
                {

                    if (fileLines[i].Contains("<!--Live Begin-->"))
                    {
                        for (int j = i + 1; j < fileLines.Count; j++)
                        {
                            // These are the two marker lines inserted by the off branch below;
                            // removing them uncomments the block.
                            if (fileLines[j].Contains("<!--DO NOT DELETE THIS LINE"))
                            {
                                fileLines.RemoveAt(j);
                            }
                            else
                            if (fileLines[j].Contains("DO NOT DELETE THIS LINE-->"))
                            {
                                fileLines.RemoveAt(j);
                            }
                            else
                            {
                                string.IsNullOrWhiteSpace(fileLines[j]);
                            }
                        }
                    }
                }
            }
            else
            {
                for (int i = 0; i < fileLines.Count; i++)
                {
                    if (fileLines[i].Contains("<!--Live Begin-->"))
                    {
                        // For example, ["<!--Live Begin-->","x","<!--Live End-->"] becomes
                        // ["<!--Live Begin-->","<!--DO NOT DELETE THIS LINE","x","DO NOT DELETE
                        // THIS LINE-->","<!--Live End-->"]. This is the shape
                        // CheckLiveDataInFormat reads as off.
                        fileLines.Insert(i + 1, "<!--DO NOT DELETE THIS LINE");
                    }
                    else
                    if (fileLines[i].Contains("<!--Live End-->"))
                    {
                        fileLines.Insert(i, "DO NOT DELETE THIS LINE-->");
                        // The closing line is inserted before the marker, so the index is advanced
                        // past the marker to avoid matching it again.
                        i++;
                    }
                }
            }

            try
            {
                // Any older backup is replaced, and the copy is taken before the original is
                // deleted, so the backup holds the file as it was before this change.
                if (File.Exists(formatBackupFilePath))
                {
                    File.Delete(formatBackupFilePath);
                    File.Copy(formatFilePath, formatBackupFilePath);
                }
                else
                {
                    File.Copy(formatFilePath, formatBackupFilePath);
                }
                File.Delete(formatFilePath);
                File.WriteAllLines(formatFilePath, fileLines.ToArray());
                // Only a successful write sets the reload flag; an IOException shows an error and
                // leaves the flag unchanged.
                _formatReloadRequired = true;
            }
            catch (System.IO.IOException)
            {
                MessageBox.Show(My.Resources.msg_UnableToSaveData, My.Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void liveDataCheckBox_CheckedChanged(object sender, EventArgs e)
        {
        }
    }
}
