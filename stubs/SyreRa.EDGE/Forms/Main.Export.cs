// Stand-in for the host's main window (SyreRa.EDGE.Forms.Main): the COC manager's lab EDD export through 004's EDD
// writers, the EDGE Lite export written to a file as plain XML, and the format's custom captions (Location, Sample,
// Task) in the host's own texts.
using System;
using System.Data;
using System.Globalization;
using System.Windows.Forms;
using System.Xml;
using SyreRa.EDGE.Extra.COC;
using SyreRa.EDP;

namespace SyreRa.EDGE.Forms
{
	public partial class Main
	{
		/// <summary>How the COC manager writes a chain of custody: the lab XML, Excel with one row per sample, Excel with the COC table.</summary>
		public enum CocExport
		{
			Xml,
			Excel,
			ExcelTables
		}

		/// <summary>The COC manager's export buttons: the chain of custody of the grid's current row, to a file the user picks.</summary>
		private void AddCocExportButtons(Form manager, DataGridView cocs)
		{
			FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34 };
			foreach (Tuple<string, CocExport, string> export in new[]
			{
				Tuple.Create("Export XML...", CocExport.Xml, "Lab EDD (*.xml)|*.xml"),
				Tuple.Create("Export Excel...", CocExport.Excel, "Excel, one row per sample (*.xlsx)|*.xlsx"),
				Tuple.Create("Export Excel (COC table)...", CocExport.ExcelTables, "Excel, COC table (*.xlsx)|*.xlsx")
			})
			{
				Button button = new Button { Text = export.Item1, AutoSize = true };
				button.Click += (s, e) =>
				{
					string cocId = Convert.ToString((cocs.CurrentRow?.DataBoundItem as DataRowView)?["chain_of_custody"]);
					if (cocId.Length > 0)
						Ask(new SaveFileDialog { Filter = export.Item3, FileName = cocId }, file => ExportCoc(cocId, file, export.Item2));
				};
				buttons.Controls.Add(button);
			}
			manager.Controls.Add(buttons);
		}

		/// <summary>Writes the chain of custody of the open EDD to the file through the writer the kind names.</summary>
		public bool ExportCoc(string cocId, string fileName, CocExport kind)
		{
			EddFormatDefinition edd = _format.Edd;
			if (kind == CocExport.Xml)
				return new EDDXMLWriter().Write(edd, EDDWriterConfiguration.GetDefaultXMLCOCFormat(edd, cocId), fileName);
			if (kind == CocExport.Excel)
				return new EDDExcelWriter().Write(edd, EDDWriterConfiguration.GetDefaultExcelCOCFormat(edd, cocId), fileName);
			return new EDDExcelTableWriter().Write(edd, EDDWriterConfiguration.GetCOCOptions(edd, cocId), fileName);
		}

		partial void AddLiteExportEntries(ToolStripMenuItem file)
		{
			file.DropDownItems.Add("Export to EDGE &Lite...", null, (s, e) => Ask(new SaveFileDialog { Filter = "EDGE Lite export (*.xml)|*.xml" }, ExportLite));
		}

		/// <summary>Writes the forms the tabs added to the Lite export: each with its task, location and title, its groups and their rows.</summary>
		public void ExportLite(string fileName)
		{
			using (XmlWriter writer = XmlWriter.Create(fileName, new XmlWriterSettings { Indent = true }))
			{
				writer.WriteStartElement("LiteExport");
				foreach (LiteForm form in _liteManager.GetExport())
				{
					writer.WriteStartElement("Form");
					writer.WriteAttributeString("task", form.Task ?? string.Empty);
					writer.WriteAttributeString("location", form.Location ?? string.Empty);
					writer.WriteAttributeString("title", form.Title ?? string.Empty);
					foreach (LiteFormFieldGroup group in form.GetGroups())
					{
						writer.WriteStartElement("Group");
						writer.WriteAttributeString("name", group.Name ?? string.Empty);
						writer.WriteAttributeString("caption", group.Caption ?? string.Empty);
						foreach (DataRow row in group.Rows)
						{
							if (row.RowState == DataRowState.Deleted || row.RowState == DataRowState.Detached)
								continue;
							writer.WriteStartElement(XmlConvert.EncodeLocalName(row.Table.TableName));
							foreach (DataColumn column in row.Table.Columns)
								if (!row.IsNull(column))
									writer.WriteElementString(XmlConvert.EncodeLocalName(column.ColumnName), Convert.ToString(row[column], CultureInfo.InvariantCulture));
							writer.WriteEndElement();
						}
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
		}

		/// <summary>The open format's custom caption of the term (FormatConfig.CustomCaption), else the term itself.</summary>
		public string GetCaption(FormatConfig.CustomCaption term)
		{
			return _format?.Config.GetCustomCaption(term.ToString()) ?? term.ToString();
		}

		/// <summary>Names the task and location list after the format's custom captions.</summary>
		private void ApplyCustomCaptions()
		{
			string locations = GetCaption(FormatConfig.CustomCaption.Location) + "s";
			Controls.Find("taskLocationsLabel", true)[0].Text = GetCaption(FormatConfig.CustomCaption.Task) + " / " + locations;
			Controls.Find("locationFilter", true)[0].Text = "Show selected " + locations.ToLower() + " only";
		}
	}
}
