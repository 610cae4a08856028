// Stand-in for the data engine's text loader (SyreRa.EDP.IO.TextFile): a delimited file whose first
// line holds the column names fills the table.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;

namespace SyreRa.EDP.IO
{
	public static partial class TextFile
	{
		public static bool LoadFile(string filename, EddTable table, char delimiter = '\t', char qualifier = '"')
		{
			if (table == null)
				return false;
			string[] lines = File.ReadAllLines(filename, Encoding.Default);
			if (lines.Length == 0)
				return false;
			List<string> header = Split(lines[0], delimiter, qualifier);
			table.Filename = filename;
			table.InitializeLoad();
			for (int l = 1; l < lines.Length; l++)
			{
				if (lines[l].Length == 0)
					continue;
				List<string> values = Split(lines[l], delimiter, qualifier);
				DataRow row = table.NewRow();
				for (int i = 0; i < header.Count && i < values.Count; i++)
				{
					if (table.Columns.Contains(header[i]) && values[i].Length > 0)
						row[header[i]] = values[i];
				}
				table.Rows.Add(row);
			}
			table.FinalizeLoad();
			return true;
		}

		private static List<string> Split(string line, char delimiter, char qualifier)
		{
			List<string> values = new List<string>();
			StringBuilder value = new StringBuilder();
			bool quoted = false;
			for (int i = 0; i < line.Length; i++)
			{
				char c = line[i];
				if (c == qualifier && quoted && i + 1 < line.Length && line[i + 1] == qualifier)
				{
					value.Append(c);
					i++;
				}
				else if (c == qualifier)
					quoted = !quoted;
				else if (c == delimiter && !quoted)
				{
					values.Add(value.ToString().Trim());
					value.Clear();
				}
				else
					value.Append(c);
			}
			values.Add(value.ToString().Trim());
			return values;
		}
	}
}
