// Stand-in for the host's chain-of-custody pieces the field sample form calls (SyreRa.EDGE.Forms): the COC table and
// lab column names, the new-COC dialog (id and lab), filling a new COC from the last one, the analysis picker that also
// keeps the user's pinned groups and analytes, and the COC manager (Main.ShowCocManager, a grid of the COC table);
// the question dialog under its older name (SyreRa.EDGE.General) and the default time option.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using SyreRa.Common;

namespace SyreRa.EDGE.Forms
{
	public static partial class COC
	{
		public const string TABLE = "COC_v1";
		public const string COLUMN_Lab = "lab_code";
	}

	public static partial class ControllerManageCOCs
	{
		/// <summary>Fills the empty columns of a new COC row from the last COC of its table (not its id).</summary>
		public static void FillCOCFromHistory(ref DataRow cocRow)
		{
			DataRow last = cocRow.Table.Rows.Cast<DataRow>().LastOrDefault(r => r.RowState != DataRowState.Deleted);
			if (last == null)
				return;
			foreach (DataColumn column in cocRow.Table.Columns)
			{
				if (column.ColumnName != "chain_of_custody" && column.ColumnName != "EDGE_rowID" && cocRow.IsNull(column))
					cocRow[column] = last[column];
			}
		}
	}

	public partial class FormCocNewId : Form
	{
		private readonly TextBox _cocId = new TextBox { Dock = DockStyle.Top, Name = "cocId" };
		private readonly ComboBox _lab = new ComboBox { Dock = DockStyle.Top, Name = "lab", Visible = false };
		private readonly Label _labLabel = new Label { Text = "Lab", Dock = DockStyle.Top, Height = 18, Visible = false };

		public FormCocNewId()
		{
			Width = 320;
			Height = 170;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			Button ok = new Button { Text = "OK", Name = "ok", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.Add(_lab);
			Controls.Add(_labLabel);
			Controls.Add(_cocId);
			Controls.Add(new Label { Text = "COC ID", Dock = DockStyle.Top, Height = 18 });
			Controls.Add(ok);
			AcceptButton = ok;
			Format format = Main.GetInstance().GetFormat();
			if (format != null)
			{
				IEnumerable<string> labs = format.Edd.Tables[COC.TABLE].Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).Select(r => r[COC.COLUMN_Lab].ToString());
				if (format.Edd.Tables.Contains("ContractSPM_v1"))
					labs = labs.Concat(format.Edd.Tables["ContractSPM_v1"].Rows.Cast<DataRow>().Select(r => r["contractor_code"].ToString()));
				_lab.Items.AddRange(labs.Where(l => l.Length > 0).Distinct().Cast<object>().ToArray());
			}
		}

		public string CocID => _cocId.Text;

		public string LabID => _lab.Text;

		public void ShowLabSelector()
		{
			_lab.Visible = true;
			_labLabel.Visible = true;
		}
	}

	/// <summary>Picks method-analyte groups and analytes of the reference values; the picked ones are pinned for the user.</summary>
	public partial class AddSaMag : Form
	{
		public partial class AnalysisDetails
		{
			public string Mag_Analyte { get; set; }
			public string ParentMag { get; set; }
		}

		private const char Separator = '└';
		private readonly CheckedListBox _list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true, Name = "list" };

		public AddSaMag(bool fieldGroups)
		{
			Text = "Add analyses";
			Width = 360;
			Height = 420;
			Button ok = new Button { Text = "OK", Name = "ok", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
			Controls.Add(_list);
			Controls.Add(ok);
			AcceptButton = ok;
			DataSet rvf = Main.GetInstance().GetFormat()?.Rvf;
			if (rvf != null && rvf.Tables.Contains("rt_mth_anl_group"))
			{
				foreach (DataRow group in rvf.Tables["rt_mth_anl_group"].Rows)
				{
					bool field = group.Table.Columns.Contains("group_type") && group["group_type"].ToString().IndexOf("field", StringComparison.OrdinalIgnoreCase) >= 0;
					if (field && !fieldGroups)
						continue;
					string code = group["method_analyte_group_code"].ToString();
					_list.Items.Add(code);
					if (rvf.Tables.Contains("rt_mth_anl_group_member"))
						foreach (DataRow member in rvf.Tables["rt_mth_anl_group_member"].Select("method_analyte_group_code = '" + code.Replace("'", "''") + "'"))
							_list.Items.Add(code + Separator + member["cas_rn"]);
				}
			}
		}

		/// <summary>The groups and analytes ticked (an analyte with its group as parent).</summary>
		public List<AnalysisDetails> MAGs
		{
			get
			{
				return _list.CheckedItems.Cast<string>().Select(i => i.Split(Separator))
					.Select(p => new AnalysisDetails { Mag_Analyte = p.Last(), ParentMag = p.Length > 1 ? p[0] : string.Empty }).ToList();
			}
		}

		protected override void OnFormClosed(FormClosedEventArgs e)
		{
			base.OnFormClosed(e);
			if (DialogResult != DialogResult.OK)
				return;
			Main main = Main.GetInstance();
			string prefix = Helpers.DataRowHelper.GetNewID() + "|" + main.GetTaskChooser().GetTaskCode() + "|";
			List<string> ticked = _list.CheckedItems.Cast<string>().ToList();
			UserOptions options = new UserOptions(GetType().FullName, CurrentUser.GetCurrentUser());
			options.SetValue("SavePinnedItemsForGroup", prefix + string.Join("¬", ticked.Where(i => i.IndexOf(Separator) < 0)));
			options.SetValue("SavePinnedItemsForAnalyte", prefix + string.Join("¬", ticked.Where(i => i.IndexOf(Separator) >= 0)));
		}
	}

	public partial class Main
	{
		/// <summary>The chain-of-custody manager: the COC table of the EDD in a grid, edited in place, and the lab EDD export of its current row.</summary>
		public void ShowCocManager()
		{
			if (_format == null || !_format.Edd.Tables.Contains(COC.TABLE))
				return;
			using (Form manager = new Form { Text = "COC Manager", Width = 700, Height = 400 })
			{
				DataGridView cocs = new DataGridView { Dock = DockStyle.Fill, DataSource = _format.Edd.Tables[COC.TABLE], Name = "cocs", AllowUserToAddRows = false };
				manager.Controls.Add(cocs);
				AddCocExportButtons(manager, cocs);
				manager.ShowDialog(this);
			}
		}
	}
}

namespace SyreRa.EDGE
{
	public static partial class General
	{
		public static DialogResult ShowQuestionDialog(string title, string message, ref string value)
		{
			return Forms.QuestionDialog.ShowQuestionDialog(title, message, ref value, 0);
		}
	}

	public partial class OptionsEdge
	{
		/// <summary>The time a new record's date takes when the current time is not used (empty: midnight).</summary>
		public string DefaultTimeForProxyMulti => CurrentUser.GetCurrentUser().GetValue("OptionsEdge.DefaultTimeForProxyMulti", string.Empty);
	}
}
