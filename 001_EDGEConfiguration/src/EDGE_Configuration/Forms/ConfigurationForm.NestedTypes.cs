/*
 * Declares small helper types nested in the configuration form: a pair of flags for default
 * formatting, a tab name paired with a list of row names, a description of an enumeration with its
 * values and separators, and two enums that classify specifications and tabs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinToolTip;
using System.IO.Pipes;
using System.Xml.Schema;
using SyreRa.EDGE.Core;
using SyreRa.EDGE.DataAccess;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.OracleClient;
using System.IO.Compression;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;


namespace EDGE_Configuration.Forms
{
    public partial class ConfigurationForm : Form, SyreRa.EDGE.IEdgeConfigTool
    {
        private class DefaultFormatSettings
        {
            public bool Lookup;
            public bool DefaultValue;
        }

        public class ErrorLink
        {
            public string tabName { get; set; }
            /// <summary>
            /// Starts as an empty list, so rows can be added without a null check.
            /// </summary>
            public List<string> rowNames = new List<string>();
        }

        public class EdgeEnum
        {
            public bool merged = false;
            public string details;
            public string source;
            public string nameElement;
            public string baseElement;
            /// <summary>
            /// Kept as the string it was given; nothing here parses it as a number.
            /// </summary>
            public string length;
            public List<string> seperator = new List<string>();
            public List<string> values = new List<string>();

            /// <summary>
            /// Stores the caller's lists directly rather than copying them, replacing the empty
            /// initial lists, so passing null leaves those fields null; merged stays false and
            /// details stays null.
            /// </summary>
            public EdgeEnum(string source, string name, string baseName, string length, List<string> values, List<string> seperator)
            {
                this.source = source;
                this.nameElement = name;
                this.baseElement = baseName;
                this.length = length;
                this.values = values;
                this.seperator = seperator;
            }
        }

        /// <summary>
        /// The explicit values run 0 to 2.
        /// </summary>
        private enum ConfigSpecification
        {
            Config = 0,
            Enum = 1,
            Settings = 2,
        }

        private enum TabTypes
        {
            Generic = 0,
            Custom = 1,
            Other = 2,
        }
    }
}
