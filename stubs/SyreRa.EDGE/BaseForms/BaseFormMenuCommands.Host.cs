// Stand-in for the host's form commands (SyreRa.EDGE.BaseForms.Forms.BaseFormMenu, shared members): format check,
// EDD load and save, window size, location choice, file/sketch/voice attachments (rows of the format's file table)
// and signatures of a record.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinToolbars;
using SyreRa.EDGE.Forms;

namespace SyreRa.EDGE.BaseForms.Forms
{
	public partial class BaseFormMenu
	{
		private static readonly Dictionary<string, List<string>> _signatures = new Dictionary<string, List<string>>();

		public static bool CheckCompatibleFormat(Format format, List<string> tableNames)
		{
			return format != null && tableNames.All(t => format.Edd.Tables.Contains(t));
		}

		public static void loadEdd()
		{
			using (OpenFileDialog dialog = new OpenFileDialog { Filter = "EDD (*.xml)|*.xml|All files|*.*" })
				if (dialog.ShowDialog() == DialogResult.OK)
					Main.GetInstance().OpenEdd(dialog.FileName);
		}

		public static void saveEdd() => Main.GetInstance().SaveExistingEdd();

		public static void MaxRestore() => Main.GetInstance().MaximizeRestore();

		public static void SelectLocation() => Main.GetInstance().GetLocationChooser().Focus();

		/// <summary>Adds a row of the format's file table for the record, with the file's name; null without a file table.</summary>
		private static DataRow AddFileRow(Format format, DataRow record, string fileName)
		{
			IFormatInfoFile files = format?.FormatInfo as IFormatInfoFile;
			if (files == null || record == null || !format.Edd.Tables.Contains(files.GetTableFile()))
				return null;
			DataRow info = format.Config.GetFileAttachementInfo(record.Table.TableName).FirstOrDefault();
			DataRow row = info != null ? files.AddFileRow(ref record, ref info) : null;
			if (row == null)
			{
				DataTable table = format.Edd.Tables[files.GetTableFile()];
				row = table.NewRow();
				string location = format.FormatInfo.GetLocationColKey();
				if (table.Columns.Contains(location) && record.Table.Columns.Contains(location))
					row[location] = record[location];
				table.Rows.Add(row);
			}
			row[files.GetColumnFileName()] = fileName;
			return row;
		}

		private static string AttachmentFolder()
		{
			string edd = Main.GetInstance().GetEddFile();
			return edd != null ? Path.GetDirectoryName(Path.GetFullPath(edd)) : Path.GetTempPath();
		}

		public static void AttachFile(ToolBase tool, Format format, DataRow record)
		{
			using (OpenFileDialog dialog = new OpenFileDialog())
				if (record != null && dialog.ShowDialog() == DialogResult.OK)
					AddFileRow(format, record, dialog.FileName);
		}

		/// <summary>A drawing of the given size, saved as PNG beside the EDD and attached to the record.</summary>
		public static void AttachSketch(ToolBase tool, Format format, DataRow record, int width, int height)
		{
			if (record == null)
				return;
			using (Bitmap bitmap = new Bitmap(width, height))
			using (Form dialog = new Form { Text = "Sketch", ClientSize = new Size(width, height + 30), FormBorderStyle = FormBorderStyle.FixedDialog })
			{
				using (Graphics g = Graphics.FromImage(bitmap))
					g.Clear(Color.White);
				PictureBox canvas = new PictureBox { Image = bitmap, Dock = DockStyle.Fill };
				Point? last = null;
				canvas.MouseDown += (s, e) => last = e.Location;
				canvas.MouseUp += (s, e) => last = null;
				canvas.MouseMove += (s, e) =>
				{
					if (last == null)
						return;
					using (Graphics g = Graphics.FromImage(bitmap))
						g.DrawLine(Pens.Black, last.Value, e.Location);
					last = e.Location;
					canvas.Invalidate();
				};
				Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
				dialog.Controls.Add(canvas);
				dialog.Controls.Add(ok);
				if (dialog.ShowDialog() != DialogResult.OK)
					return;
				string file = Path.Combine(AttachmentFolder(), "sketch_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".png");
				bitmap.Save(file, ImageFormat.Png);
				AddFileRow(format, record, file);
			}
		}

		/// <summary>A voice memo: a recorded audio file chosen by the user, copied beside the EDD under the given name.</summary>
		public static void AttachVoice(ToolBase tool, Format format, DataRow record, string fileName)
		{
			using (OpenFileDialog dialog = new OpenFileDialog { Filter = "Audio (*.mp3;*.wav)|*.mp3;*.wav|All files|*.*" })
			{
				if (record == null || dialog.ShowDialog() != DialogResult.OK)
					return;
				string file = Path.Combine(AttachmentFolder(), string.IsNullOrEmpty(fileName) ? Path.GetFileName(dialog.FileName) : fileName);
				File.Copy(dialog.FileName, file, true);
				AddFileRow(format, record, file);
			}
		}

		public static void AttachVoice(ToolBase tool, Format format, DataRow record, DataRow fileInfo, string fileName) => AttachVoice(tool, format, record, fileName);

		private static string SignatureKey(DataRow record, string keyColumn) => record != null && record.Table.Columns.Contains(keyColumn) ? record.Table.TableName + "|" + record[keyColumn] : null;

		/// <summary>Signs the record with a name the user enters; the signatures are listed in the panel.</summary>
		public static void Sign(Form form, FlowLayoutPanel signaturePanel, FlowLayoutPanel printPanel, DataRow record, string keyColumn, ToolBase tool)
		{
			string key = SignatureKey(record, keyColumn);
			string name = Environment.UserName;
			if (key == null || QuestionDialog.ShowQuestionDialog("Sign", "Signed by", ref name, 100) != DialogResult.OK)
				return;
			if (!_signatures.ContainsKey(key))
				_signatures[key] = new List<string>();
			_signatures[key].Add(name + " " + DateTime.Now.ToString("g"));
			ShowSignatures(signaturePanel, key);
		}

		public static void DeleteSignatures(Form form, FlowLayoutPanel signaturePanel, FlowLayoutPanel printPanel, DataRow record, string keyColumn, ToolBase tool)
		{
			string key = SignatureKey(record, keyColumn);
			if (key != null)
				_signatures.Remove(key);
			ShowSignatures(signaturePanel, key);
		}

		private static void ShowSignatures(Control panel, string key)
		{
			if (panel == null)
				return;
			panel.Controls.Clear();
			List<string> signatures;
			if (key != null && _signatures.TryGetValue(key, out signatures))
				foreach (string signature in signatures)
					panel.Controls.Add(new Label { Text = signature, AutoSize = true });
		}

		/// <summary>Shows the record's signatures and enables the record tools only while there is a record.</summary>
		public static void UpdateForm(Form form, Control signaturePanel, Control mainPanel, UltraToolbarsManager manager, Format format, DataRow record, DataRow parentRecord, string keyColumn, bool allowEdit)
		{
			ShowSignatures(signaturePanel, SignatureKey(record, keyColumn));
			foreach (string key in new[] { "Attachments_File", "Attachments_Sketch", "Attachments_Memo", "Attachments_Sign", "Record_Delete", "Copy" })
				if (manager.Tools.Exists(key))
					manager.Tools[key].SharedPropsInternal.Enabled = record != null && allowEdit;
			manager.EndInit();
		}
	}
}
