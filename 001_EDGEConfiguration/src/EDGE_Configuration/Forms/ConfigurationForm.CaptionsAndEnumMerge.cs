using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MessageBox = SyreRa.EDGE.Helpers.MessageBoxHelper;
using System.Xml;
using System.Xml.Schema;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;

namespace EDGE_Configuration.Forms
{
   public partial class ConfigurationForm : System.Windows.Forms.Form, IEdgeConfigTool
   {
      #region move enum located in list enum
      //Event handler for moving enum loacted in list view down
      private void ultraButton1_Click(object sender, EventArgs e)
      {
         // Values of the ConvertKeyFieldsToUpper node may not be reordered; any other node falls
         // through to the move.
         if (!(_categoryUltraTree.SelectedNodes[0].Text.Equals("ConvertKeyFieldsToUpper")))
         { 
            // Moving down needs exactly one selected item that is not already last.
            if (_enumUltraListView.SelectedItems.Count == 1 && _enumUltraListView.SelectedItems[0].Index < _enumUltraListView.Items.Count - 1)
            {
               XmlSchemaSimpleTypeRestriction restriction =
               (_categoryUltraTree.SelectedNodes[0].Tag as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction;
               int index = _enumUltraListView.SelectedItems[0].Index + 1;

               // Switch Ultra listview item
               var enumItem = _enumUltraListView.SelectedItems[0];
               // Removing and then inserting at the old index + 1 puts the item after its former
               // next neighbour. For A,B,C with A selected, removal leaves B,C and inserting at 1
               // gives B,A,C.
               _enumUltraListView.Items.Remove(enumItem);
               _enumUltraListView.Items.Insert(index, enumItem);
               // Reselect the moved item so repeated clicks keep moving the same value.
               _enumUltraListView.SelectedItems.Clear();
               _enumUltraListView.SelectedItems.Add(enumItem);
               // switch xml order
               XmlSchemaEnumerationFacet origin = enumItem.Tag as XmlSchemaEnumerationFacet;
               // Look up the facet's own position instead of reusing the list index, because
               // restriction.Facets can also hold non-enumeration facets such as maxLength, so the
               // two positions can differ.
               index = restriction.Facets.IndexOf(origin) + 1;
               // The same remove-then-insert on the facets keeps the saved XML order in step with
               // what the list shows.
               restriction.Facets.Remove(origin);
               restriction.Facets.Insert(index, origin);
               _saveRequired = true;
            _enumChanged = true;
            }
         }
         else
         {
            MessageBox.Show(My.Resources.msg_KeyFieldsUpperCannotBeEdited, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
         }
         
      }

      //Event handler for moving enums loacted in view up.
      private void ultraButton2_Click(object sender, EventArgs e)
      {
        
         if (!(_categoryUltraTree.SelectedNodes[0].Text.Equals("ConvertKeyFieldsToUpper")))
         {
         // Moving up needs exactly one selected item that is not already first.
         if (_enumUltraListView.SelectedItems.Count == 1 && _enumUltraListView.SelectedItems[0].Index > 0)
         {
            XmlSchemaSimpleTypeRestriction restriction =
               (_categoryUltraTree.SelectedNodes[0].Tag as XmlSchemaSimpleType).Content as XmlSchemaSimpleTypeRestriction;
            int index = _enumUltraListView.SelectedItems[0].Index - 1;

            // Switch Ultra listview item
            var enumItem = _enumUltraListView.SelectedItems[0];
            _enumUltraListView.Items.Remove(enumItem);
            _enumUltraListView.Items.Insert(index, enumItem);
            _enumUltraListView.SelectedItems.Clear();
            _enumUltraListView.SelectedItems.Add(enumItem);
            // switch xml order
            XmlSchemaEnumerationFacet origin = enumItem.Tag as XmlSchemaEnumerationFacet;
            // The item being moved sits after the target slot, so removing it first does not shift
            // index - 1. For A,B,C with C selected, the result is A,C,B.
            index = restriction.Facets.IndexOf(origin) - 1;
            restriction.Facets.Remove(origin);
            restriction.Facets.Insert(index, origin);
            _saveRequired = true;
              _enumChanged = true;
            }

         }
         else
         {
          MessageBox.Show(My.Resources.msg_KeyFieldsUpperCannotBeEdited, My.Resources.Title_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
          }

      }
      #endregion

      #region separator option
      //Event handler that shows the use of the separator option.
      private void _separatorUltraCheckEditor_CheckedChanged(object sender, EventArgs e)
      {
         // A non-null Tag means a separator attribute is already attached to a facet, so toggling
         // changes saved content. Toggling with none attached does not mark a save.
         if (_separatorUltraTextEditor.Tag != null)
            _saveRequired = true;

         _separatorUltraTextEditor.Enabled = _separatorUltraCheckEditor.Checked;
         if (_separatorUltraTextEditor.Enabled == false)
         {
            // The Tag is cleared before the text so that a ValueChanged raised by clearing the
            // text finds no attribute to write into.
            _separatorUltraTextEditor.Tag = null;
            _separatorUltraTextEditor.Text = string.Empty;
         }

         if (_enumUltraListView.Items.Count > 0)
         {
            XmlSchemaEnumerationFacet facet = null;
            foreach (var item in _enumUltraListView.Items)
            {
               facet = item.Tag as XmlSchemaEnumerationFacet;
               if (facet != null 
                  && facet.UnhandledAttributes != null 
                  && facet.UnhandledAttributes.Length > 0)
               {
                  List<XmlAttribute> attributes = facet.UnhandledAttributes.ToList();
                  // Walk backwards so RemoveAt does not skip the element that slides into the
                  // removed slot. The name test ignores case and namespace, so every separator
                  // attribute goes, whatever its prefix.
                  for (int i = attributes.Count - 1; i >= 0; i--)
                     if (attributes[i].LocalName.ToLower().Equals("separator"))
                        attributes.RemoveAt(i);

                  // Set null rather than an empty array when no other unhandled attributes remain.
                  if (attributes.Count > 0)
                     facet.UnhandledAttributes = attributes.ToArray();
                  else
                     facet.UnhandledAttributes = null;
               }
            }

            // Every facet was stripped above, so after this at most one separator exists per type,
            // and it sits only on the first listed value.
            if (_separatorUltraTextEditor.Enabled)
            {
               facet = _enumUltraListView.Items[0].Tag as XmlSchemaEnumerationFacet;
               if (facet != null)
               {
                  // An XmlAttribute needs an owner document, hence the throwaway XmlDocument. The
                  // edd prefix and namespace match the declaration writeData emits.
                  XmlAttribute attr = new XmlDocument().CreateAttribute("edd", "separator", "http://www.syrera.com/support/edp/ff");
                  attr.Value = _separatorUltraTextEditor.Text;
                  // Keeping the attribute in Tag lets ValueChanged edit this same attribute in
                  // place as the user types.
                  _separatorUltraTextEditor.Tag = attr;

                  if (facet.UnhandledAttributes == null)
                     facet.UnhandledAttributes = new XmlAttribute[] { attr };
                  else
                  {
                     List<XmlAttribute> attributes = facet.UnhandledAttributes.ToList();
                     attributes.Add(attr);
                     facet.UnhandledAttributes = attributes.ToArray();
                  }
               }
            }
         }
      }
      #endregion

      #region ValueChanged
      private void _separatorUltraTextEditor_ValueChanged(object sender, EventArgs e)
      {
         // Text is copied only while a separator attribute is attached; with the option unchecked,
         // typing changes nothing in the XML.
         if (_separatorUltraTextEditor.Tag != null && _separatorUltraTextEditor.Tag is XmlAttribute)
         {
            (_separatorUltraTextEditor.Tag as XmlAttribute).Value = _separatorUltraTextEditor.Text;
            _saveRequired = true;
         }
         // Set on every edit, even when no attribute is attached.
         _enumChanged = true;
      }
      #endregion

      //Initially fills the CaptionList with all the possible custom caption names
      private void initializeCaptionList() 
      {
         //load custom captions list
         customCaptions.AddRange(Enum.GetNames(typeof(FormatConfig.CustomCaption)));
      }

      private void addToCaptionList(string s)
      {
         customCaptions.Add(s);
      }
      #region Caption Section

      /// <summary>
      ///  this function is display caption section
      ///  for set default column name and custom column name to display
      /// </summary>
      private void DisplayCaptionSection()
      {
         List<string> captions = new List<string>();
         _captionPanel.BringToFront();
         _captionPanel.Enabled = true;
         initializeCaptionList();
         captions = Main.GetInstance().GetFormat().Config.GetListOfCaptions();
         // The table is built only on the first display. Later displays keep the existing rows,
         // including edits not yet saved.
         if (ultraGrid2.DataSource == null)
         {
            DataTable dt = new DataTable("Captions");
            dt.Columns.Add(new System.Data.DataColumn("Default", typeof(string)));
            dt.Columns.Add(new System.Data.DataColumn("Custom", typeof(string)));
            // Only the Custom column is editable. The Default value is the key that
            // SaveCaptionSection passes to UpdateCaptionConfig.
            dt.Columns[0].ReadOnly = true;
            ultraGrid2.DataSource = dt;
            
            // Captions already in the config come first in their stored order, then any
            // CustomCaption name not yet listed. With captions {A,B} and CustomCaption {B,C}, the
            // rows are A,B,C.
            if (captions.Count != 0)
            {
               foreach (string s in captions)
               {
                  dt.Rows.Add(s, Main.GetInstance().GetFormat().Config.GetCustomCaption(s));
               }
               foreach (string s in customCaptions)
               {
                  if (!captions.Contains(s))
                  {
                     dt.Rows.Add(s, Main.GetInstance().GetFormat().Config.GetCustomCaption(s));
                  }
               }
            }
            else
            {
               foreach (string s in customCaptions)
               {
                  dt.Rows.Add(s, Main.GetInstance().GetFormat().Config.GetCustomCaption(s));
               }
            }
            // Widths are set after binding, since the band's columns exist only once the data
            // source is assigned.
            if (ultraGrid2.DisplayLayout != null && ultraGrid2.DisplayLayout.Bands != null && ultraGrid2.DisplayLayout.Bands.Count > 0)
               foreach (var col in ultraGrid2.DisplayLayout.Bands[0].Columns)
                  col.Width = 200;

         }
      }

      // this function is close section
      private void CloseCaptionSection()
      {
         _captionPanel.Enabled = false;
      }

      // this function is update capation section
      private void SaveCaptionSection()
      {
         // Commit the changed captions and write it to xml file
         DataTable dt = null;
         if (ultraGrid2.DataSource != null)
         {
            if (ultraGrid2.DataSource is DataTable)
               dt = (DataTable) ultraGrid2.DataSource;

            // GetChanges returns null when nothing was edited. Otherwise only added or modified
            // rows are sent to the config.
            if ((ultraGrid2.DataSource as DataTable).GetChanges() != null)
            { 
               foreach (DataRow dr in (ultraGrid2.DataSource as DataTable).GetChanges().Rows)
               {
                  _edgeFormat.Config.UpdateCaptionConfig(dr[0] as string, dr[1] as string);
               }
            }
            // Accepting after the loop stops the same rows from being sent again on the next save.
            dt.AcceptChanges();
         }
         // The config is accepted and saved even when the grid was never shown.
         _edgeFormat.Config.AcceptChanges();
         _edgeFormat.Config.Save();
      }
      #endregion

      #region Format Migration Section

      #region Import

      /// <summary>
      /// This file contains methods that allow users to migrate an old format to the new [format]-enum.xml file to avoid
      /// re-adding enumerations. If an enum value already exists, it will not be added to the final enum.
      /// If a value is selected to be removed, it must be removed in the migrating format.
      /// </summary>
      private void importButton_Click(object sender, EventArgs e)
      {
         // The merge reads the enum file from disk, so unsaved edits are left out of it unless
         // saved here.
         if (_saveRequired == true)
         {
            if (MessageBox.Show(My.Resources.msg_SaveBeforeMergingEnumFile, My.Resources.Title_Save, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
               SaveConfig();
               if (_saveRequired)
                  return;
            }
         }
          // Setting DialogResult closes the form when the merge succeeds.
          isMigrate = initializeEnumMerge(null);
         if (isMigrate){
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
         }
      }
      #endregion

      #region Overwrite - deprecated method
      /// <summary>
      /// This method allows users to select an existing formats configuration file and overwrite the current selected
      /// formats configurations.
      /// </summary>
      private void configReplace_Click(object sender, EventArgs e)
      {
         if (_saveRequired == true)
         {
            if (MessageBox.Show(My.Resources.msg_SaveBeforeOverwriteConfig, My.Resources.Title_Save, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
               SaveConfig();
               if (_saveRequired)
                  return;
            }
         }
         isMigrate = initializeConfigMerge(null);
         if (isMigrate){
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
         }
      }
      #endregion

      #region MigrateAll - deprecated method
      private void migrateAll_Click(object sender, EventArgs e)
      {
         if (_saveRequired == true)
         {
            if (MessageBox.Show(My.Resources.msg_SaveDataBeforeMigratingData, My.Resources.Title_Save, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
               SaveConfig();
               if (_saveRequired)
                  return;
            }
         }
         migrateSettingsAndFormat();
      }
      #endregion
      #region Initializers

      //Start Enum Migration/merge process.
      private bool initializeEnumMerge(string enumFilename)
      {
         bool successful = false;
         string _enumFilename = null;
         // Clear both lists so a second merge in the same session does not stack on the first.
         currentEnumerationList.Clear();
         oldEnumerationList.Clear();

         FolderBrowserDialog filepath = new FolderBrowserDialog();
         OpenFileDialog fileSelection = new OpenFileDialog();
         fileSelection.Filter = "Template files (*.xml)|*.xml|All files (*.*)|*.*";
         fileSelection.FilterIndex = 1;
         fileSelection.Title = My.Resources.msg_SelectEnumFileToMerge;

         // A null name means interactive use: confirm, then pick a file. A given name skips both.
         if (enumFilename == null)
         {
            if (MessageBox.Show(My.Resources.msg_CurrentEnumWillBeOverwritten, My.Resources.Title_Warning, MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
               if (fileSelection.ShowDialog() == DialogResult.OK)
               {
                  try
                  {
                     _enumFilename = fileSelection.FileName;
                  }
                  catch (Exception)
                  {
                     MessageBox.Show(My.Resources.msg_UnableToReadFile, My.Resources.Title_Warning, MessageBoxButtons.OK);
                     return false;
                  }
                  successful = SetupLoadEnum(_enumFilename);
               }
            }
         }
         else
         {
            successful = SetupLoadEnum(enumFilename);
         }
         return successful;
      }

      //Load both the current enum and the old enum that you want to migrate, this method can be either called by:
      // 1) drag and drop or control + f event must pass a fileName parameter.
      // 2) importButton_Click method will call the menu line 'merge with enum' merge file must be selected on the File Explorer Dialog window.
      private bool SetupLoadEnum(String fileName)
      {
         bool successful = false;
         _edgeFormat = Main.GetInstance().GetFormat();
         // The merge target is always "<FormatName>-enum.xml" in the open format's folder.
         _enumXmlPath = Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatName + "-enum.xml");
         // formatComparer also stores the path in enumString, which everything below reads, so it
         // must run first.
         if (formatComparer(fileName, ConfigSpecification.Enum))
         {
            // Merging the target file into itself is refused.
            if (!enumString.Equals(_enumXmlPath))
            {
               // A file with the same name from another folder merges without asking; a different
               // name asks first.
               if (Path.GetFileName(enumString).Equals(Path.GetFileName(_enumXmlPath)))
               {
                  // Both files must be read before writeData, because writeData deletes and
                  // rewrites the target.
                  LoadEnumData();
                  mergeData();
                  writeData(_enumXmlPath);
                  successful = true;
               }
               else
               {
                  if (!(Path.GetFileName(enumString).Equals(Path.GetFileName(_enumXmlPath))))
                  {
                     if (MessageBox.Show(My.Resources.msg_FormatNotMatched, My.Resources.Title_Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
                     {
                        LoadEnumData();
                        mergeData();
                        writeData(_enumXmlPath);
                        successful = true;
                     }
                  }
               }
            }
            else
            {
               if (enumString.Equals(_enumXmlPath))
               {
                  MessageBox.Show(My.Resources.msg_EnumMergeFailed, My.Resources.Title_Warning, MessageBoxButtons.OK);
                  successful = false;
               }
            }
         }
         else
         {
            MessageBox.Show(My.Resources.msg_InvalidFilename, My.Resources.Title_Warning, MessageBoxButtons.OK);
            successful = false;
         }
         return successful;
      }

      // Initialize the migration method for incoming configs files jus like the enum. This method can be called the same way
      // the enum migrator is called.
      // 1) drag and drop event
      // 2) Selection of the file location on the FileExplorer window when calling the configReplace_Click method on a button press.
      private bool initializeConfigMerge(String file)
      {
         String selectedPath = null;
         bool successful = false;
         if (file == null)
         {
            OpenFileDialog fileSelection = new OpenFileDialog();
            fileSelection.Filter = "Template files (*.xml)|*.xml|All files (*.*)|*.*";
            fileSelection.FilterIndex = 1;
            fileSelection.Title = My.Resources.msg_SelectConfigFileToMerge;
            if (MessageBox.Show(My.Resources.msg_ConfigFileOverwritten, My.Resources.Title_Warning, MessageBoxButtons.OKCancel) == DialogResult.OK)
            {
               if (fileSelection.ShowDialog() == DialogResult.OK)
               {
                  try
                  {
                     selectedPath = fileSelection.FileName;
                  }
                  catch (Exception)
                  {
                     MessageBox.Show(My.Resources.msg_UnableToReadFile, My.Resources.Title_Warning, MessageBoxButtons.OK);
                  }
                  if (formatComparer(selectedPath, ConfigSpecification.Config))
                  {
                     successful = MigrateConfigFile(selectedPath);
                  }
                  else
                     MessageBox.Show(String.Format(My.Resources.msg_InvalidFileType, selectedPath), My.Resources.Title_Warning, MessageBoxButtons.OK);
               }
            }
         }
         else if (formatComparer(file, ConfigSpecification.Config))
         {
            successful = MigrateConfigFile(file);
         } else
            MessageBox.Show(String.Format(My.Resources.msg_InvalidFileType, file), My.Resources.Title_Warning, MessageBoxButtons.OK);
         return successful;
      }
      #endregion

      #region Enumeration Section

      // Load the enum data from the old and current enum files to be processed 
      private void LoadEnumData()
      {
         XmlReader xmlReaderOld = null;
         XmlReader xmlReaderCurrent = null;

         // Setup XmlReader to load enumerations from old enum file
         FileStream readerOld = new FileStream(enumString, FileMode.Open, FileAccess.Read); //Loaded file to parse enums from
         // enumString is the file chosen for merging, as set by formatComparer.
         xmlReaderOld = new XmlTextReader(readerOld) { XmlResolver = null };

         // extractEnumerations clears the schema attribute lists on each call. Because the current
         // file is read second, its xs:schema attributes are the ones writeData writes back.
         extractEnumerations(xmlReaderOld, oldEnumerationList);
         xmlReaderOld.Close();
         readerOld.Close();

         // Setup XmlReader to load enumerations from current enum file
         FileStream readerCurrent = new FileStream(_enumXmlPath, FileMode.Open, FileAccess.ReadWrite);
         // Opened with write access although only read, so a read-only target fails here before
         // any backup or rewrite happens.
         xmlReaderCurrent = new XmlTextReader(readerCurrent) { XmlResolver = null };

         extractEnumerations(xmlReaderCurrent, currentEnumerationList);
         xmlReaderCurrent.Close();
         readerCurrent.Close();
      }

      // Extract the enumerations from the xmlReader and places them in an edgeEnum structured line
      private void extractEnumerations(XmlReader xmlReader, List<EdgeEnum> EnumerationList)
      {
         //Temp variables for storing edgeEnum struct files
         string source = null;
         string nameElement = null;
         string baseElement = null;
         string length = null;
         string details = null;
         List<string> values = null;
         List<string> seperator = null;
         EdgeEnum newEnumStruct = null;
         bool schema_complete = false;

         schemaNames.Clear();
         schemaValues.Clear();
         if (xmlReader != null){
            while (xmlReader.Read())
            {
               //IF it is enum header
               if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals("xs:schema") && xmlReader.HasAttributes)
               {
                  xmlReader.MoveToFirstAttribute();

                  do
                  {
                     //read in schema attributes
                     if (!(xmlReader.Value.Equals("http://www.syrera.com/support/edp/ff") || 
                           xmlReader.Value.Equals("http://www.w3.org/2001/XMLSchema")))
                     {
                        // Attributes whose value is the XSD or edd namespace are skipped, because
                        // writeData writes those two declarations itself.
                        schemaNames.Add(xmlReader.Name);
                        schemaValues.Add(xmlReader.Value);
                     }
                  } while (xmlReader.MoveToNextAttribute() && !schema_complete);
                  // Only the first xs:schema element supplies header attributes.
                  schema_complete = true;
               }
               ////IF it is a new enum
               if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals(String.Concat("xs:simpleType")))
               {
                  //Reset all local variables
                  values = new List<string>();
                  seperator = new List<string>();
                  nameElement = null;
                  baseElement = null;
                  length = null;
                  source = null;
                  // The type name is taken by position, so files must put the name attribute first
                  // on xs:simpleType.
                  nameElement = xmlReader.GetAttribute(0); //Element name that is the category type: ex. Ex.) sedtodate, DIP_or_elevation etc.
                  while (xmlReader.NodeType != XmlNodeType.EndElement)
                  {
                     xmlReader.Read();
                     // source and documentation data
                     if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals(String.Concat("xs:annotation")))
                     {
                        while (xmlReader.NodeType != XmlNodeType.EndElement)
                        {
                           xmlReader.Read();
                           // The source is the first attribute of xs:documentation. Only text
                           // nodes longer than 10 characters are taken as details.
                           if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals("xs:documentation"))
                              source = xmlReader.GetAttribute(0);
                           //  4 Enumeration details only
                           else if (xmlReader.Value.Length > 10)
                              details = xmlReader.Value;
                        }
                        //close documentation
                        xmlReader.Read();
                        //close source
                        xmlReader.Read();
                        if (xmlReader.NodeType == XmlNodeType.EndElement)
                           xmlReader.Read();
                     }
                     //IF  it is a basetype or a length
                     if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals(String.Concat("xs:restriction")))
                     {
                        // The base type is read positionally, as the first attribute of
                        // xs:restriction.
                        baseElement = xmlReader.GetAttribute(0);
                        while (xmlReader.NodeType != XmlNodeType.EndElement)
                        {
                           xmlReader.Read();
                           if (xmlReader.NodeType == XmlNodeType.Element && xmlReader.Name.Equals(String.Concat("xs:maxLength")))
                              length = xmlReader.GetAttribute(0);
                           //IF  it is a element value
                           else if (xmlReader.NodeType == XmlNodeType.Element
                               && xmlReader.Name.Equals(String.Concat("xs:enumeration")) && xmlReader.HasAttributes)
                           {
                              // With two attributes, the first is the separator and the second the
                              // value. That matches writeData, which writes separator before
                              // value.
                              if (xmlReader.AttributeCount == 2)
                              {
                                 seperator.Add(xmlReader.GetAttribute(0));
                                 values.Add(xmlReader.GetAttribute(1));
                              }
                              else
                              {
                                 // A null placeholder keeps seperator index-aligned with values,
                                 // which the merge and the writer rely on.
                                 seperator.Add(null);
                                 values.Add(xmlReader.GetAttribute(0));
                              }

                           }
                        }
                     }

                  }
                  //Reset Struct container Values

                  newEnumStruct = new EdgeEnum(source, nameElement, baseElement, length, values, seperator);
                  
                  newEnumStruct.details = details;
                  EnumerationList.Add(newEnumStruct);
               }
            }
         }
      }

      // Method to merge enum together from old files into the new enum file
      // Called upon after setting up the loading enumeration lists from several file locations
      // Data will be merged properly and then programmed to write the data to the new enum file
      public void mergeData()
      {
         string enumSpecial = "dip_or_elevation"; //Special case where format values should be uppercase
         int index = 0;

         for (int i = 0; i < currentEnumerationList.Count; ++i)
         {
            for (int j = 0; j < oldEnumerationList.Count; ++j)
            {
               //If the nameElements match, ie. Enum keys have the same value
               if (currentEnumerationList[i].nameElement == oldEnumerationList[j].nameElement)
               {
                  oldEnumerationList[j].merged = true; //Merged data originates in the Settings, and will be placed in the top of value category

                  //Migrated using EDGE Settings - add extra enumerations to the top of current enumeration categories as long as enumeration doesn't exist in Settings
                  if (currentEnumerationList[i].source != null && currentEnumerationList[i].source.Equals("EDGE Settings"))
                  {
                     // Only the first "DIP" in the old list is lowercased, before the comparisons
                     // below.
                     if (oldEnumerationList[j].nameElement == enumSpecial && oldEnumerationList[j].values.Contains("DIP"))
                        oldEnumerationList[j].values[oldEnumerationList[j].values.IndexOf("DIP")] = oldEnumerationList[j].values[oldEnumerationList[j].values.IndexOf("DIP")].ToString().ToLower();

                     for (int k = 0; k < oldEnumerationList[j].values.Count; ++k)
                     {
                        //If the new/old enumerations files does not contain 
                        if (!(currentEnumerationList[i].values.Contains(oldEnumerationList[j].values[k])))
                        {
                           // Values and separators are inserted at the same index to keep them
                           // aligned. The index advances so old values keep their relative order
                           // at the top. Current [x,y] with old [a,b] gives [a,b,x,y].
                           currentEnumerationList[i].values.Insert(index, oldEnumerationList[j].values[k]);
                           currentEnumerationList[i].seperator.Insert(index++, oldEnumerationList[j].seperator[k]);
                        }
                        else
                        {
                           // A value that already exists is not inserted, but the index still
                           // advances. If it is the old first value, it is swapped into first
                           // place. Current [x,a,y] with old [a,b]: the swap gives [a,x,y], then b
                           // is inserted at 1, giving [a,b,x,y].
                           if (k == 0)
                           {
                              //Swap the values of the duplicate enums
                              string temp;
                              int index_swap = currentEnumerationList[i].values.IndexOf(oldEnumerationList[j].values[k]);
                              temp = currentEnumerationList[i].values[k];
                              currentEnumerationList[i].values[k] = oldEnumerationList[j].values[k];
                              currentEnumerationList[i].values[index_swap] = temp;
                           }
                           index++;
                        }
                     }
                     // The insert position restarts at the top for the next current type. The
                     // break means only the first old type with this name is merged.
                     index = 0; //Weird way to reset the for loop and make it retrieve new enumerations
                     break; //Exit old enumerations loop
                  }
                  //Migrated Using Format Configs - Merge replaces configs with extra enumerations added to the bottom of the enumeration lists
                  else
                  {
                     // The old lists are assigned by reference, not copied. Source and details of
                     // the current type are kept. Breaking here lets the first matching old type
                     // win.
                     currentEnumerationList[i].values = oldEnumerationList[j].values;
                     currentEnumerationList[i].seperator = oldEnumerationList[j].seperator;
                     currentEnumerationList[i].baseElement = oldEnumerationList[j].baseElement;
                     currentEnumerationList[i].length = oldEnumerationList[j].length;
                     //  Do not break out here if you want to favor old constraint lengths instead of new constraint lengths
                     break; //Exit loop: Let old constraints overwrite duplicate values
                  }
               }
            }
         }

         //Migrate remaining enumerations as new enumeration categories (Enumerations data not included in new enum file)
         for (int x = 0; x < oldEnumerationList.Count; ++x)
         {
            // Old types never matched by name are appended after all current types.
            if (!(oldEnumerationList[x].merged))
            {
               EdgeEnum eEnumStruct = new EdgeEnum(oldEnumerationList[x].source, oldEnumerationList[x].nameElement, oldEnumerationList[x].baseElement, oldEnumerationList[x].length,
                      oldEnumerationList[x].values, oldEnumerationList[x].seperator);
               currentEnumerationList.Add(eEnumStruct);
            }
         }
      }

      // Method to write the data into the loaded enum file path passed in
      private void writeData(String fileName)
      {
         string xs = "xs";
         string annotation = "annotation";
         string documentation = "documentation";
         string simpleType = "simpleType";
         string restriction = "restriction";
         string maxLength = "maxLength";
         string enumeration = "enumeration";

         // schemaNames and schemaValues are parallel lists, so one counter indexes both.
         int i = 0; //Used to iterate through schemaValues
         // Create a backup of the loaded enum xml file first before deleting it and rewriting the file.
         if (File.Exists(Path.GetFullPath(_enumXmlPath) + ".old"))
         {
            // File.Copy does not overwrite, so any earlier backup is deleted first; only one .old
            // generation is kept.
            File.Delete(Path.GetFullPath(_enumXmlPath) + ".old");
         }

         // If the rewrite below fails, the .old file holds the previous content.
         File.Copy(Path.GetFullPath(_enumXmlPath), Path.GetFullPath(_enumXmlPath) + ".old"); //Creating a backup of the enum xml file we want to extract xml from
         File.Delete(_enumXmlPath); // Deleting the loaded enum xml file after, backing up the file for user resorting


         FileStream writerEnum = new FileStream(_enumXmlPath, FileMode.Create, FileAccess.ReadWrite);
         XmlTextWriter xmlWriterEnum = new XmlTextWriter(writerEnum, new UTF8Encoding());
         xmlWriterEnum.Formatting = Formatting.Indented;
         xmlWriterEnum.WriteStartDocument();
         xmlWriterEnum.WriteStartElement(xs, "schema", "123");

         //Output schema info
         foreach (string names in schemaNames)
         {
            // Header attributes are written back in the order they were read.
            xmlWriterEnum.WriteAttributeString(names, schemaValues[i++]);
         }

         // These declarations bind the xs and edd prefixes used on the elements and separator
         // attributes below.
         xmlWriterEnum.WriteAttributeString("xmlns", "xs", null, "http://www.w3.org/2001/XMLSchema");
         xmlWriterEnum.WriteAttributeString("xmlns", "edd", null, "http://www.syrera.com/support/edp/ff");


         //Output Enum file
         foreach (var enumStruct in currentEnumerationList)
         {
            // Elements are opened only for non-null fields. The two closing calls below pair up
            // only when nameElement and baseElement are both set or both null.
            if (enumStruct.nameElement != null)
            {
               xmlWriterEnum.WriteStartElement(xs, simpleType, null);
               xmlWriterEnum.WriteAttributeString("name", enumStruct.nameElement); //Write out the name of the enum: (Ex. sedtoft,include_elevation etc.) 
            }
            if (enumStruct.source != null)
            {

               xmlWriterEnum.WriteStartElement(xs, annotation, null);
               xmlWriterEnum.WriteStartElement(xs, documentation, null);
               xmlWriterEnum.WriteAttributeString("source", enumStruct.source); //Documentation source (Ex.) Users_enum_file
               xmlWriterEnum.WriteValue(enumStruct.details); //Enumeration details if any
               xmlWriterEnum.WriteEndElement(); //Close documentation brace
               xmlWriterEnum.WriteEndElement(); //Close annotation brace
            }
            if (enumStruct.baseElement != null)
            {
               xmlWriterEnum.WriteStartElement(xs, restriction, null);
               xmlWriterEnum.WriteAttributeString("base", enumStruct.baseElement);
            }

            if (enumStruct.length != null)
            {
               xmlWriterEnum.WriteStartElement(xs, maxLength, null);
               xmlWriterEnum.WriteAttributeString("value", enumStruct.length);
               xmlWriterEnum.WriteEndElement(); //Close maxlenth brace
            }

            //Output Values for the particular enum categoy
            for (int x = 0; x < enumStruct.values.Count; ++x)
            {
               xmlWriterEnum.WriteStartElement(xs, enumeration, null);
               // The separator is written before value so that extractEnumerations reads it as
               // attribute 0 when re-reading this file.
               if (enumStruct.seperator[x] != null)
               {
                  xmlWriterEnum.WriteAttributeString("edd", "separator", null, enumStruct.seperator[x]); //Write out the seperators of the enum values
               }
               xmlWriterEnum.WriteAttributeString("value", enumStruct.values[x]); //Write out enum value
               xmlWriterEnum.WriteEndElement(); //Close enumeration brace
            }
            //Close Restrictions brace
            if (enumStruct.nameElement != null)
            {
               // WriteEndElement closes the innermost open element, which is the restriction when
               // one was opened.
               xmlWriterEnum.WriteEndElement();
            }
            //Closing Out XML file.
            if (enumStruct.baseElement != null)
            {
               xmlWriterEnum.WriteEndElement();
            }
         }

         xmlWriterEnum.WriteEndElement();
         xmlWriterEnum.WriteEndDocument();
         xmlWriterEnum.Close();
         writerEnum.Close();
         MessageBox.Show(My.Resources.msg_EnumMergeSuccess, My.Resources.Title_Notice, MessageBoxButtons.OK);

         // Call this to Reload the Enums in the enum.xml file to gets it to update
         _categoryUltraTree.Nodes["Enum"].Nodes.Clear(); // Clear previous data
         // The Enum node's children are cleared first, so reloading does not list names twice.
         LoadEnumNames(); // Reload Enum names planted on left nav pane (UltraTree) of the Enumeratios in the file
         return;
      }
      #endregion

      #region Configs Section-deprecated method

      //Returns whether the selected file name matches the given file type and remembers the selected path.
      private bool formatComparer(string selectedPath, ConfigSpecification type)
      {
         bool enum_match = false;
         bool config_match = false;

         // Only the file name is tested, and the patterns are not anchored at the end. Any name
         // containing "-enum.xml" or "_Config.xml" matches; the test is case-sensitive.
         Regex enum_match_exact = new Regex(@".*\-enum\.xml"); // "formatname-enum.xml" e.q:nct12-enum.xml
         Regex config_match_exact = new Regex(@".*_Config\.xml"); // "formatname_Config.xml" e.q: nct12_Config.xml

         if (type.Equals(ConfigSpecification.Enum))
         {
            if (enum_match_exact.IsMatch(Path.GetFileName(selectedPath))) //Selected enum path ends with .xml
            {
               // The stored path changes only on a match; otherwise the previous value stays.
               enumString = selectedPath;//Set global variable:enumString = selectedPath;
               enum_match = true;
            }
         }
         else if (type.Equals(ConfigSpecification.Config))
         {
            if (config_match_exact.IsMatch(Path.GetFileName(selectedPath))) // Selected config path ends with .xml
            {
               configString = selectedPath; // Set global variable :configString = selectedPath;
               config_match = true;
            }
         }

         return enum_match || config_match;

      }

      /// <summary>
      /// This method migrates the configurations from an existing file structure to the selected file structure.
      /// </summary>
      /// <param name="folderPath">Directory that specifies path to format migrating configurations from</param>
      /// <returns>Whether merging configs were successful</returns>
      public bool MigrateConfigFile(string folderPath)
      {
         // Variable declarations
         string newFile = System.IO.Path.Combine(_edgeFormat.FormatFolder, _edgeFormat.FormatName + "_Config.xml");
         // The argument is used as the path of the config file to copy in.
         String currFile = folderPath;
         // versionNumber is determined from the current file
         bool returnType = false;

         // Check whether the selected format for config migration is the same as the one currently open
         if (!currFile.Equals(newFile))
         {
            //Tries to match filenames, ie. if format name is the same.
            if (System.IO.Path.GetFileName(currFile).Equals(System.IO.Path.GetFileName(newFile)))
            { 
               // A file with the same name from another folder replaces the config without asking.
               // The old backup is removed first, because File.Copy does not overwrite.
               if (File.Exists(newFile + ".old"))
               {
                  File.Delete(newFile + ".old");
               }
               // Save the old file in format of old in case need to restore; a format without a config has nothing to back up.
               if (File.Exists(newFile))
                  File.Copy(newFile, newFile + ".old");
               //rename selected config -> name of old file
               if (File.Exists(newFile))
               {
                  File.Delete(newFile);

               }
               // The target was deleted just before this, so the copy cannot collide with it.
               File.Copy(currFile, newFile);
               returnType = true;
            }
            // If the configs can't be merged
            else if (!(System.IO.Path.GetFileName(currFile).Equals(System.IO.Path.GetFileName(newFile))))
            {
               // A differently named config replaces the current one only after the user confirms.
               if (MessageBox.Show(My.Resources.msg_FormatNotMatched, My.Resources.Title_Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
               {
                  //Save the old file in format of old in case need to restore type: (file_name).xml.old
                  if (File.Exists(newFile + ".old"))
                  {
                     File.Delete(newFile + ".old");
                  }
                  // a format without a config has nothing to back up.
                  if (File.Exists(newFile))
                     File.Copy(newFile, newFile + ".old");
                  //rename selected config -> name of old file
                  if (File.Exists(newFile))
                  {
                     File.Delete(newFile);

                  }
                  File.Copy(currFile, newFile);
                  returnType = true;
               }
            }
         }
         else if (currFile.Equals(newFile))
         {
            MessageBox.Show(My.Resources.msg_ConfigMergeFailed, My.Resources.Title_Notice, MessageBoxButtons.OK);
         }

         // only migrate old configs for now
         double oldVersionNumber = GetVersionNumber(newFile);

         // The version is read from the target after any copy, so it is the imported file's
         // version. When nothing was copied, no upgrade runs.
         if (returnType)
         {
            try
            {
               // Migrate for the version number extracted from the old configs
               if (oldVersionNumber < 6.4)
               {
                  // Only configs below 6.4 are upgraded, and the upgrade edits the copied target
                  // rather than the source file.
                  returnType = returnType && MigrateConfigFile6_4(newFile);
               }
            }
            catch
            {
               // Any upgrade failure reports the whole import as failed. The copied file and its
               // .old backup stay on disk.
               returnType = false;
            }
         }

         if (returnType)
         {
            MessageBox.Show(My.Resources.msg_ConfigMergeSuccess, My.Resources.Title_Notice, MessageBoxButtons.OK);
         }
         return returnType;
      }
      #endregion
      #endregion

   }
}
