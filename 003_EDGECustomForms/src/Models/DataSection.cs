using System;
using System.Linq;
using EDGE.CustomForms.Model;

namespace EDGE.CustomForms.Models
{
    /// <summary>
    /// The layout of a data section as the forms store it: "table|title|column¬caption¬column¬caption...", and its
    /// properties (the defaults for new rows) as "table|title|column¬default¬column¬default...".
    /// </summary>
    public class DataSection
    {
        private const char PART_SEPARATOR = '|';
        private const char COLUMN_SEPARATOR = '¬';

        public string SectionName { get; set; }

        public string DisplayName { get; set; }

        /// <summary>
        /// The columns shown, in order. Empty means all the columns of the table.
        /// </summary>
        public SectionColumnList Columns { get; set; } = new SectionColumnList();

        /// <summary>
        /// The columns that have a default for new rows.
        /// </summary>
        public SectionColumnList PropertyColumns { get; set; } = new SectionColumnList();

        /// <summary>
        /// Reads a layout string. Column entries come in column¬caption pairs; empty entries are skipped, and a column
        /// without a caption is captioned with its name.
        /// </summary>
        public static bool Parse(string s, out DataSection section)
        {
            section = ParseHeader(s);
            if (section == null)
            {
                return false;
            }
            string[] parts = s.Split(new[] { PART_SEPARATOR }, 3);
            if (parts.Length > 2)
            {
                string[] entries = parts[2].Split(new[] { COLUMN_SEPARATOR }, StringSplitOptions.RemoveEmptyEntries);
                for (int i = 0; i < entries.Length; i += 2)
                {
                    section.Columns.Add(new SectionColumn { ColumnName = entries[i], DisplayName = i + 1 < entries.Length ? entries[i + 1] : entries[i] });
                }
            }
            return true;
        }

        /// <summary>
        /// Reads a properties string: column¬default pairs, where the default may be empty.
        /// </summary>
        public static bool ParseProperties(string s, out DataSection section)
        {
            section = ParseHeader(s);
            if (section == null)
            {
                return false;
            }
            string[] parts = s.Split(new[] { PART_SEPARATOR }, 3);
            if (parts.Length > 2 && parts[2].Length > 0)
            {
                string[] entries = parts[2].Split(COLUMN_SEPARATOR);
                for (int i = 0; i + 1 < entries.Length; i += 2)
                {
                    if (entries[i].Length > 0)
                    {
                        section.PropertyColumns.Add(new SectionColumn { ColumnName = entries[i], DisplayName = entries[i], DefaultOverride = entries[i + 1] });
                    }
                }
            }
            return true;
        }

        private static DataSection ParseHeader(string s)
        {
            if (string.IsNullOrEmpty(s))
            {
                return null;
            }
            string[] parts = s.Split(new[] { PART_SEPARATOR }, 3);
            if (parts.Length < 2 || parts[0].Length == 0)
            {
                return null;
            }
            return new DataSection { SectionName = parts[0], DisplayName = parts[1] };
        }

        /// <summary>
        /// The layout with the defaults of the properties set on its columns.
        /// </summary>
        public static DataSection MergeDataSections(DataSection layout, DataSection properties)
        {
            DataSection merged = new DataSection { SectionName = layout.SectionName, DisplayName = layout.DisplayName };
            foreach (SectionColumn column in layout.Columns)
            {
                SectionColumn property = properties?.PropertyColumns.FirstOrDefault(p => p.ColumnName == column.ColumnName);
                merged.Columns.Add(new SectionColumn { ColumnName = column.ColumnName, DisplayName = column.DisplayName, DefaultOverride = property != null ? property.DefaultOverride : column.DefaultOverride });
            }
            if (properties != null)
            {
                merged.PropertyColumns.AddRange(properties.PropertyColumns);
            }
            return merged;
        }

        public override string ToString()
        {
            return SectionName + PART_SEPARATOR + DisplayName + PART_SEPARATOR
                + string.Join(COLUMN_SEPARATOR.ToString(), Columns.Select(c => c.ColumnName + COLUMN_SEPARATOR + c.DisplayName));
        }

        public string PropertyString()
        {
            return SectionName + PART_SEPARATOR + DisplayName + PART_SEPARATOR
                + string.Join(COLUMN_SEPARATOR.ToString(), PropertyColumns.Select(c => c.ColumnName + COLUMN_SEPARATOR + Convert.ToString(c.DefaultOverride)));
        }
    }
}
