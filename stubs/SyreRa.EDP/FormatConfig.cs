// Stand-in for the host's format configuration (SyreRa.EDGE.FormatConfig): the settings a format keeps in
// <FormatFolder>/<FormatName>_Config.xml (tabs, custom captions, location-file settings, EDP export options, and one
// table of column settings per format table).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;

namespace SyreRa.EDGE
{
	public partial class FormatConfig : DataSet
	{
		public enum CustomCaption
		{
			Location,
			Sample,
			Task,
		}

		private const string TAB = "ITab";
		private const string CAPTION = "Caption";
		private const string FORMAT_FILE = "FormatFile";
		private const string EDP_EXPORT = "EdpExport";

		public string FileName { get; }

		public string Version { get; private set; } = "6.5";

		public FormatConfig(string fileName)
		{
			FileName = fileName;
			DataSetName = "Config";
			if (File.Exists(fileName))
			{
				XmlDocument doc = new XmlDocument();
				doc.Load(fileName);
				if (doc.DocumentElement.HasAttribute("version"))
					Version = doc.DocumentElement.GetAttribute("version");
				doc.DocumentElement.Attributes.RemoveAll();
				ReadXml(new XmlNodeReader(doc));
			}
			Table(TAB, "name", "caption", "title", "visible", "location_types");
			Table(CAPTION, "default", "custom");
			Table(FORMAT_FILE, "table", "enabled", "place_type", "place_code", "place_subcode", "monitor", "filter");
			Table(EDP_EXPORT, "disable_location_loading");
			AcceptChanges();
		}

		/// <summary>
		/// Writes the configuration to the format's config file.
		/// </summary>
		public void Save()
		{
			XmlDocument doc = new XmlDocument();
			using (StringWriter writer = new StringWriter())
			{
				WriteXml(writer);
				doc.LoadXml(writer.ToString());
			}
			doc.DocumentElement.SetAttribute("version", Version);
			doc.Save(FileName);
		}

		/// <summary>
		/// Makes sure the column settings table of a format table exists, with one row per column of the table.
		/// </summary>
		public void AddTable(ref DataTable table)
		{
			DataTable settings = Table(table.TableName, "name", "caption", "visible", "order", "default", "required", "lookup", "lookupcolumn", "includecolumn", "filter_column", "filter_value");
			foreach (DataColumn column in table.Columns)
			{
				if (Find(settings, "name", column.ColumnName) == null)
					settings.Rows.Add(column.ColumnName, column.Caption, true, column.Ordinal, null, false);
			}
		}

		public string GetTabCaption(string name) => Text(Find(Tables[TAB], "name", name), "caption") ?? name;

		public string GetFormTitleCaption(string name) => Text(Find(Tables[TAB], "name", name), "title") ?? GetTabCaption(name);

		public bool GetTabAvaliablility(string name) => Flag(Find(Tables[TAB], "name", name), "visible", true);

		public string GetTabHoleTypes(string name) => Text(Find(Tables[TAB], "name", name), "location_types") ?? string.Empty;

		public void UpdateTabConfig(string name, string caption, string title, bool available, string locationTypes)
		{
			DataRow row = Get(TAB, "name", name);
			row["caption"] = (object)caption ?? DBNull.Value;
			row["title"] = (object)title ?? DBNull.Value;
			row["visible"] = available;
			row["location_types"] = (object)locationTypes ?? DBNull.Value;
		}

		public List<string> GetListOfCaptions() => Tables[CAPTION].Rows.Cast<DataRow>().Select(r => r["default"].ToString()).ToList();

		public string GetCustomCaption(string caption) => Text(Find(Tables[CAPTION], "default", caption), "custom");

		public void UpdateCaptionConfig(string caption, string custom)
		{
			Get(CAPTION, "default", caption)["custom"] = (object)custom ?? DBNull.Value;
		}

		public bool GetFormatFileEnabled(string table) => Flag(Find(Tables[FORMAT_FILE], "table", table), "enabled", false);

		public string GetFormatFilePlaceType(string table) => Text(Find(Tables[FORMAT_FILE], "table", table), "place_type");

		public string GetFormatFilePlaceCode(string table) => Text(Find(Tables[FORMAT_FILE], "table", table), "place_code");

		public string GetFormatFilePlaceSubCode(string table) => Text(Find(Tables[FORMAT_FILE], "table", table), "place_subcode");

		public string GetFormatFilePlaceFilter(string table) => Text(Find(Tables[FORMAT_FILE], "table", table), "filter");

		public bool GetFormatFileMonitor(string table) => Flag(Find(Tables[FORMAT_FILE], "table", table), "monitor", false);

		public void UpdateFormatFileConfig(string table, bool enabled, string placeType, string placeCode, string placeSubCode, bool monitor, string filter)
		{
			DataRow row = Get(FORMAT_FILE, "table", table);
			row["enabled"] = enabled;
			row["place_type"] = placeType;
			row["place_code"] = placeCode;
			row["place_subcode"] = placeSubCode;
			row["monitor"] = monitor;
			row["filter"] = filter;
		}

		public bool EdpExport_DisableLocationLoading
		{
			get { return Flag(Tables[EDP_EXPORT].Rows.Cast<DataRow>().FirstOrDefault(), "disable_location_loading", false); }
			set
			{
				DataRow row = Tables[EDP_EXPORT].Rows.Count > 0 ? Tables[EDP_EXPORT].Rows[0] : Tables[EDP_EXPORT].Rows.Add();
				row["disable_location_loading"] = value;
			}
		}

		private DataTable Table(string name, params string[] columns)
		{
			DataTable table = Tables.Contains(name) ? Tables[name] : Tables.Add(name);
			foreach (string column in columns.Where(c => !table.Columns.Contains(c)))
				table.Columns.Add(column);
			return table;
		}

		private static DataRow Find(DataTable table, string keyColumn, string key)
		{
			return table?.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && r[keyColumn].ToString() == key);
		}

		private DataRow Get(string table, string keyColumn, string key)
		{
			DataRow row = Find(Tables[table], keyColumn, key);
			if (row == null)
			{
				row = Tables[table].NewRow();
				row[keyColumn] = key;
				Tables[table].Rows.Add(row);
			}
			return row;
		}

		private static string Text(DataRow row, string column)
		{
			return row == null || row.IsNull(column) || row[column].ToString().Length == 0 ? null : row[column].ToString();
		}

		private static bool Flag(DataRow row, string column, bool defaultValue)
		{
			bool value;
			return row != null && bool.TryParse(row[column].ToString(), out value) ? value : defaultValue;
		}
	}
}
