/*
 * Produces XML output for EDDWriter: groups become elements, fields become text-only child
 * elements, and field values are stripped of characters that XML does not allow. StartWriting must
 * be called first, because it creates the XmlWriter that every other method uses. EndWriting
 * finishes the document and closes the file.
 */
using System;
using System.IO;
using System.Xml;
using SyreRa.EDP;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace SyreRa.EDGE.Extra.COC
{
    public class EDDXMLWriter : EDDWriter
    {
        private XmlWriter _writer;
        /// <summary>
        /// Counts the values that lost characters. Because it is never reset, the warning box
        /// appears only once per writer instance.
        /// </summary>
        int illegalCharactersFound = 0;

        public override void StartWriting(string fileName)
        {
            _writer = XmlWriter.Create(fileName);
            _writer.WriteStartDocument();
        }

        public override void StartGroup(string groupName)
        {
            _writer.WriteStartElement(groupName);
        }

        public override void WriteField(string fieldName, string value)
        {
            try
            {
                string xmlString = removeXmlChar(value);
                _writer.WriteElementString(fieldName, xmlString);
            }
            catch (InvalidOperationException)
            {
                //if you don't want to log or show it, its ok.  Probably in the middle
                //Of a element that you wanted to end, and that operation is supposed
                //to throw an InvalidOperationException if you're not in an element.
            }
        }

        public override void EndGroup()
        {
            _writer.WriteEndElement();
        }

        public override void EndWriting()
        {
            try
            {
                _writer.WriteEndDocument();
            }
            catch (Exception)
            {
                //no message, this is normal
            }
            finally
            {
                // Closing in finally releases the file even when WriteEndDocument throws.
                _writer.Close();
            }
        }

        public string removeXmlChar(string textCell)
        {
            // Removes anything outside the XML character ranges (tab, line feed, carriage return,
            // U+0020 and up, excluding U+FFFE and U+FFFF), plus any high surrogate not followed by
            // a low one and any low surrogate not preceded by a high one. Valid surrogate pairs
            // are kept.
            string pattern = @"[^\x09\x0A\x0D\x20-\uD7FF\uD800-\uDFFF\uE000-\uFFFD]|[\uD800-\uDBFF](?![\uDC00-\uDFFF])|(?<![\uD800-\uDBFF])[\uDC00-\uDFFF]";
            string rs = string.Empty;
            if (textCell == null || textCell == string.Empty)
            {
                return string.Empty;
            }
            else
            {
                if (!Regex.Replace(textCell, pattern, "").Equals(textCell))
                {
                    illegalCharactersFound = illegalCharactersFound + 1;
                    if (illegalCharactersFound == 1) { MessageBox.Show("Illegal character found, EDGE " + "will remove it.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning); }
                }
                string r = Regex.Replace(textCell, pattern, "");
                return r;
            }
            
        }
    }
}
