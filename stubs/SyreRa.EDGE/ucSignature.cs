// Stand-in for the host's signature control (SyreRa.EDGE.ucSignature): signs a data row under a signature name; the
// author and date are kept in the user settings under the tab, the signature name and the row's key.
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SyreRa.Common;

namespace SyreRa.EDGE
{
	public partial class ucSignature : UserControl
	{
		private readonly Label _caption = new Label { Dock = DockStyle.Top, Height = 18, Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold) };
		private readonly Label _text = new Label { Dock = DockStyle.Fill };
		private readonly FlowLayoutPanel _buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 30 };
		private readonly Button _sign = new Button { Text = "Sign", Name = "Sign" };
		private readonly Button _clear = new Button { Text = "Clear", Name = "Clear" };
		private DataRow _dataRow;
		private string _signatureName;
		private bool _showControlPanel = true;

		public ucSignature()
		{
			_buttons.Controls.AddRange(new Control[] { _sign, _clear });
			Controls.Add(_text);
			Controls.Add(_buttons);
			Controls.Add(_caption);
			_sign.Click += (s, e) => Sign(Environment.UserName, DateTime.Now);
			_clear.Click += (s, e) => Sign("", DateTime.MinValue);
		}

		public Format EDGEFormat { get; set; }

		public string TabName { get; set; }

		public bool LockOnSign { get; set; }

		public string SignatureAuthor { get; set; } = "";

		public DateTime SignatureDate { get; set; }

		public bool ShowControlPanel
		{
			get { return _showControlPanel; }
			set { _buttons.Visible = _showControlPanel = value; }
		}

		public string SignatureName
		{
			get { return _signatureName; }
			set { _signatureName = value; _caption.Text = value; }
		}

		public DataRow DataRow
		{
			get { return _dataRow; }
			set { _dataRow = value; LoadSignature(); }
		}

		public bool IsSigned => !string.IsNullOrEmpty(SignatureAuthor);

		private string Key()
		{
			DataTable table = _dataRow?.Table;
			if (table == null || _dataRow.RowState == DataRowState.Detached || _dataRow.RowState == DataRowState.Deleted)
				return null;
			DataColumn[] key = table.PrimaryKey.Length > 0 ? table.PrimaryKey : new[] { table.Columns["EDGE_rowID"] ?? table.Columns[0] };
			return "Signature|" + TabName + "|" + SignatureName + "|" + table.TableName + "|" + string.Join("|", key.Select(c => _dataRow[c].ToString()));
		}

		public void LoadSignature()
		{
			string key = Key();
			string[] value = (key == null ? "" : CurrentUser.GetCurrentUser().GetValue(key, "")).Split('|');
			SignatureAuthor = value[0];
			SignatureDate = value.Length > 1 ? DateTime.Parse(value[1], null, System.Globalization.DateTimeStyles.RoundtripKind) : DateTime.MinValue;
			RefreshSig();
		}

		public void RefreshSig()
		{
			_text.Text = _dataRow == null ? "" : IsSigned ? "Signed by " + SignatureAuthor + " on " + SignatureDate.ToString("g") : "Not signed";
			_sign.Enabled = _dataRow != null && !IsSigned;
			_clear.Enabled = _dataRow != null && IsSigned && !LockOnSign;
		}

		/// <summary>Signs the row (an empty author clears the signature).</summary>
		public void Sign(string author, DateTime date)
		{
			string key = Key();
			if (key == null)
				return;
			CurrentUser.GetCurrentUser().SetValue(key, author == "" ? "" : author + "|" + date.ToString("o"));
			LoadSignature();
		}

		public void HideButtons(bool hide)
		{
			_buttons.Visible = !hide && ShowControlPanel;
		}

		public void Disable()
		{
			Enabled = false;
		}
	}
}
