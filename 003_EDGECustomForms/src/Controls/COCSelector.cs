/*
 * Shows a panel of check boxes, one per method analyte group or analyte, that edit which groups a
 * sample carries on a chain of custody in the EDD's SampleCOCSPM_v1 table. SetUp builds the fixed
 * boxes from configured lists, filtered by the RVF reference tables, and DisplayData then loads
 * one chain of custody and sample. Loading adds bold boxes for groups scheduled on the lab's
 * contract, ticks the boxes already on file and adds temporary boxes for stored groups that have
 * no box. A user tick adds or removes rows, updates bottle rows and raises COCChanged, using the
 * ids DisplayData stored, so DisplayData has to run before any user tick.
 */
using SyreRa.EDGE;
using EDGE.CustomForms.Helpers;
using SyreRa.EDGE.Extra.Helpers;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace EDGE.CustomForms.Controls
{
  public class COCSelector : UserControl
  {
    private const string COC_TABLE = "COC_v1";
    private const string COC_SPM_TABLE = "SampleCOCSPM_v1";
    private const string COC_BOTTLE_TABLE = "ContractMagSPM_Bottles";
    /// <summary>
    /// Set by SetUp. Its Edd and Rvf data sets are read and, for Edd, written by every handler
    /// below.
    /// </summary>
    private SyreRa.EDGE.Format _edgeFormat;
    /// <summary>
    /// Upper-case keys of boxes added through AddMagCheckBox. Only these keys can be dropped by
    /// RemoveMagCheckBox and RefreshCheckBoxList, so boxes built by SetUp stay.
    /// </summary>
    private List<string> _pinMagsCheckbox = new List<string>();
    /// <summary>
    /// Boxes built by SetUp and AddMagCheckBox, keyed by the upper-cased group code alone. Their
    /// details carry no contract MAG id.
    /// </summary>
    private Dictionary<string, CheckBox> _magsCheckbox = new Dictionary<string,CheckBox>();
    /// <summary>
    /// Boxes for groups scheduled on the lab contract, keyed by upper-cased group code followed by
    /// upper-cased contract MAG id. The whole dictionary is replaced by UpdateMissingSPM on each
    /// load.
    /// </summary>
    private Dictionary<string, CheckBox> _spmMagsCheckbox = new Dictionary<string, CheckBox>();
    /// <summary>
    /// Boxes made during a load for stored rows that match no other box. They are removed again at
    /// the start of the next load that finds the chain of custody.
    /// </summary>
    private List<CheckBox> _tempMagsCheckbox = new List<CheckBox>();
    /// <summary>
    /// True while DisplayData sets boxes, so cb_CheckedChanged does not add or delete rows for
    /// those changes.
    /// </summary>
    private bool _loading;
    private string _cocId;
    private string _sampleCode;
    private string _sampleRowId;
    private IContainer components;
    private FlowLayoutPanel _flowLayoutPanel;
    
    /// <summary>
    /// Bold marks boxes scheduled on the lab contract; DisplayData resets every box to the plain
    /// font before re-marking them.
    /// </summary>
    private Font _boldFont = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
    private Font _plainFont = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));

    /// <summary>
    /// Stored in each box's Tag and read back in cb_CheckedChanged to build the row filters.
    /// CONTRACT_MAG_ID stays null for boxes made from group codes alone.
    /// </summary>
    private struct CheckBoxDetails
    {
      public string METHOD_ANALYTE_GROUP_CODE;
      public string CONTRACT_MAG_ID;
    }
    public COCSelector()
    {
      InitializeComponent();
    }

    public void SetUp(SyreRa.EDGE.Format edgeFormat)
    {
      SetUp(edgeFormat, null, null);
    }

    /// <summary>
    /// Rebuilds the fixed boxes: members first, then groups, each kept only if the RVF table lists
    /// it. The SPM, temporary and pinned collections are not cleared here. Two names that are equal
    /// after ToUpper (for example "Lead" in both lists) give the same key, and Dictionary.Add
    /// throws ArgumentException.
    /// </summary>
    public void SetUp(SyreRa.EDGE.Format edgeFormat, List<string> overrideAnalytesGroups, List<string> overrideAnalytesMembers)
    {
      _edgeFormat = edgeFormat;

      _flowLayoutPanel.Controls.Clear();
      _magsCheckbox.Clear();

      List<string> analyteGroups = new List<string>();
      List<string> analyteMembers = new List<string>();
      if(_edgeFormat != null)
      {

        // If either override list is given, both replace the lists read from the EDD; a list
        // not given counts as empty.
        if(overrideAnalytesGroups != null || overrideAnalytesMembers != null)
        {
          analyteGroups = overrideAnalytesGroups ?? analyteGroups;
          analyteMembers = overrideAnalytesMembers ?? analyteMembers;
      }
        else
        {
          // Without overrides the lists come from the EDD's COC settings through
          // EnumSettingsHelper.
          analyteGroups = EnumSettingsHelper.GetCOCGroups(_edgeFormat.Edd);
          analyteMembers = EnumSettingsHelper.GetCOCMembers(_edgeFormat.Edd);
        }

        CheckBox newCheckbox = new CheckBox();
        newCheckbox.CreateGraphics();

        if(_edgeFormat != null && _edgeFormat.Rvf != null && _edgeFormat.Rvf.Tables.Contains("rt_analyte"))
        {
          foreach(string mag in analyteMembers)
          {
            //only add a checkbox for the member, if it appears in the rvf rt_analyte table.
            if(_edgeFormat.Rvf.Tables["rt_analyte"].Select(string.Format("[chemical_name] = '{0}'", mag.Replace("'", "''"))).Length > 0)
            {
              string key = mag.ToUpper();
              CreateMagCheckBox(key, mag);
            }
          }
        }

        if(_edgeFormat != null && _edgeFormat.Rvf != null && _edgeFormat.Rvf.Tables.Contains("rt_mth_anl_group"))
        {
          foreach(string mag in analyteGroups)
          {
            //only add a checkbox for the group, if it appears in the rvf rt_mth_anl_group table.
            if(_edgeFormat.Rvf.Tables["rt_mth_anl_group"].Select(string.Format("[method_analyte_group_code] = '{0}'", mag.Replace("'", "''"))).Length > 0)
            {
              string key = mag.ToUpper();
              CreateMagCheckBox(key, mag);
            }
          }
        }

      }
    }

    /// <summary>
    /// Boxes made here carry only the group code, so their filters in cb_CheckedChanged match
    /// stored rows with any contract MAG id.
    /// </summary>
    private void CreateMagCheckBox(string key, string mag)
    {
      CheckBox newCheckbox = new CheckBox();

      CheckBoxDetails details = new CheckBoxDetails();
      details.METHOD_ANALYTE_GROUP_CODE = mag;

      AssignMagDescToCheckbox(newCheckbox, details);
      newCheckbox.AutoSize = true;
      newCheckbox.Tag = details;
      _flowLayoutPanel.Controls.Add(newCheckbox);
      newCheckbox.CheckedChanged += new EventHandler(cb_CheckedChanged);
      _magsCheckbox.Add(key, newCheckbox);
    }

    /// <summary>
    /// A null sample code reloads through DisplayData, which then disables the control because no
    /// sample is given. Any other value only replaces the stored sample code and row id, without
    /// re-ticking boxes.
    /// </summary>
    public void UpdateSampleCode(string locationCode, string sampleCode, string sampleRowId)
    {
      if (sampleCode == null)
      {
        DisplayData(_cocId, locationCode, sampleCode, sampleRowId);
      }
      else
      {
        _sampleCode = sampleCode;
        _sampleRowId = sampleRowId;
      }
    }

    /// <summary>
    /// Stores the ids used later by cb_CheckedChanged, then rebuilds the ticks with _loading set.
    /// If the EDD has no COC_v1 table nothing is changed, and if the chain of custody is not found
    /// or the sample code is empty the control is disabled.
    /// </summary>
    public void DisplayData(string cocId, string locationCode, string sampleCode, string sampleRowId)
    {
      _cocId = cocId;
      _sampleCode = sampleCode;
      _sampleRowId = sampleRowId;

      _loading = true;

      if(_edgeFormat != null && _edgeFormat.Edd != null && _edgeFormat.Edd.Tables.Contains(COC_TABLE))
      {
        // Clears every tick and bold mark first, so only the current sample's rows and scheduled
        // groups show afterwards.
        foreach (CheckBox cb in _flowLayoutPanel.Controls.OfType<CheckBox>())
        {
          cb.Checked = false;
          cb.Font = _plainFont;
        }
        DataRow[] cocRows = _edgeFormat.Edd.Tables[COC_TABLE].Select(string.Format("[{0}] = '{1}'", "chain_of_custody", cocId));
        if(cocRows.Length > 0 && !string.IsNullOrEmpty(sampleCode))
        {
          this.Enabled = true;
          // Refreshes the bold scheduled boxes for the lab on the first matching COC row before
          // the stored rows are matched against them.
          UpdateDisplaySPMScheduledCOC(locationCode, sampleCode, cocRows[0]["lab_code"].ToString());

          foreach(CheckBox cb in _tempMagsCheckbox)
          {
            cb.CheckedChanged -= new EventHandler(cb_CheckedChanged);
            _flowLayoutPanel.Controls.Remove(cb);
          }
          _tempMagsCheckbox.Clear();
          DataRow[] cocSPMRow = _edgeFormat.Edd.Tables[COC_SPM_TABLE].Select(string.Format("[{0}] = '{1}' and [{2}] = '{3}'",
                  "chain_of_custody", cocId, "sys_sample_code", sampleCode.Replace("'", "''")));

          foreach (DataRow row in cocSPMRow)
          {
            if(!row.IsNull("method_analyte_group_code"))
            {
              // Key matches both dictionaries: a row with group "Metals" and no MAG id gives
              // "METALS" and ticks the SetUp box, while MAG id "12" gives "METALS12" and ticks the
              // scheduled box.
              string key = row["method_analyte_group_code"].ToString().ToUpper() + row["spm_contract_mag_id"].ToString().ToUpper();
              if(_magsCheckbox.ContainsKey(key))
              {
                _magsCheckbox[key].Checked = true;
              }
              else if(_spmMagsCheckbox.ContainsKey(key))
              {
                _spmMagsCheckbox[key].Checked = true;
              }
              else
              {
                // A stored row with no box gets a ticked temporary box; ticking it here raises no
                // row change because its handler is attached only afterwards.
                CheckBox temp = new CheckBox();
                CheckBoxDetails details = new CheckBoxDetails();
                details.METHOD_ANALYTE_GROUP_CODE = row["method_analyte_group_code"].ToString();
                temp.Tag = details;
                temp.Checked = true;
                AssignMagDescToCheckbox(temp, details);
                temp.AutoSize = true;
                _flowLayoutPanel.Controls.Add(temp);
                _tempMagsCheckbox.Add(temp);
                temp.CheckedChanged += new EventHandler(cb_CheckedChanged);
              }
            }
          }
         
        }
        else
        {
          this.Enabled = false;
        }
      }

      _loading = false;

    }

    /// <summary>
    /// Runs without _loading, so each box that changes raises cb_CheckedChanged, adding or deleting
    /// its rows and raising COCChanged once per changed box.
    /// </summary>
    public void UpdateCOCSelection(bool checkedValue)
    {
      foreach (CheckBox cb in _flowLayoutPanel.Controls.OfType<CheckBox>())
      {
        cb.Checked = checkedValue;
      }
    }

    /// <summary>
    /// Collects the contract MAGs scheduled for the sample. It finds the sample's sample_id, the
    /// distinct MAG ids on its results, and the contract for the lab code, then picks those MAGs
    /// from ContractMagSPM_v1. Rows with an analytic method count as members and the rest as
    /// groups. If any step finds nothing, both lists stay empty and UpdateMissingSPM removes every
    /// scheduled box.
    /// </summary>
    private void UpdateDisplaySPMScheduledCOC(string locationCode, string sampleCode, string labCode)
    {
      List<CheckBoxDetails> analyteGroups = new List<CheckBoxDetails>();
      List<CheckBoxDetails> analyteMembers = new List<CheckBoxDetails>();

      if(_edgeFormat != null && _edgeFormat.Edd != null && _edgeFormat.Edd.Tables.Contains("SampleSPM_v1") && _edgeFormat.Edd.Tables.Contains("ResultsSPM_v1")
        && _edgeFormat.Edd.Tables.Contains("ContractSPM_v1") && _edgeFormat.Edd.Tables.Contains("ContractMagSPM_v1"))
      {
        DataRow[] sampleRows = _edgeFormat.Edd.Tables["SampleSPM_v1"].Select(string.Format("sys_loc_code = '{0}' and sys_sample_code = '{1}'", locationCode.Replace("'", "''"), sampleCode.Replace("'", "''")));
        if(sampleRows.Length > 0)
        {
          string sampleId = sampleRows[0]["sample_id"].ToString();
          List<object> resultMags = _edgeFormat.Edd.Tables["ResultsSPM_v1"].AsEnumerable().Where(row => row["sample_id"].ToString() == sampleId)
            .Select(row => row["spm_contract_mag_id"]).Distinct().ToList();

          // Builds an OR filter such as "spm_contract_mag_id = '5' or spm_contract_mag_id = '9'"
          // from the distinct result MAG ids.
          StringBuilder sb = new StringBuilder();
          foreach (object mag in resultMags)
          {
            if(sb.Length > 0)
            {
              sb.Append(" or ");
            }
            sb.Append(string.Format("spm_contract_mag_id = '{0}'", mag));
          }

          DataRow[] contractRows = _edgeFormat.Edd.Tables["ContractSPM_v1"].Select(string.Format("contractor_code = '{0}'", labCode));

          string spmContractId = string.Empty;
          if(contractRows.Length > 0 && !string.IsNullOrEmpty(contractRows[0]["spm_contract_id"].ToString()))
          {
            spmContractId = contractRows[0]["spm_contract_id"].ToString();
          }
          if(spmContractId.Length > 0 && sb.Length > 0)
          {
            DataRow[] cocRows;
            // Unless the CocFieldMag option is on, MAGs whose group_type contains "field" are left
            // out; a null group_type is kept.
            if(OptionsEdge.GetInstance().CocFieldMag)
            {
              cocRows = _edgeFormat.Edd.Tables["ContractMagSPM_v1"].Select(string.Format("spm_contract_id = '{0}' and ({1})", spmContractId, sb.ToString()));
            }
            else
            {
              cocRows = _edgeFormat.Edd.Tables["ContractMagSPM_v1"].Select(string.Format("spm_contract_id = '{0}' and ({1}) and (group_type is null or group_type not like '%field%')", spmContractId, sb.ToString()));
            }
            foreach(DataRow cocRow in cocRows)
            {
              if(!cocRow.IsNull("method_analyte_group_code"))
              {
                if(!cocRow.IsNull("analytic_method"))
                {
                  CheckBoxDetails details = new CheckBoxDetails
                  {
                    METHOD_ANALYTE_GROUP_CODE = cocRow["method_analyte_group_code"].ToString(),
                    CONTRACT_MAG_ID = cocRow["spm_contract_mag_id"].ToString()
                  };                  
                  analyteMembers.Add(details);
                }
                else
                {
                  CheckBoxDetails details = new CheckBoxDetails
                  {
                    METHOD_ANALYTE_GROUP_CODE = cocRow["method_analyte_group_code"].ToString(),
                    CONTRACT_MAG_ID = cocRow["spm_contract_mag_id"].ToString()
                  };
                  analyteGroups.Add(details);
                }
              }
            }
          }
        }
      }

      UpdateMissingSPM(analyteGroups, analyteMembers);
    }

    /// <summary>
    /// Reconciles the scheduled boxes with the new lists. A box whose key is still present is
    /// reused, made bold and given the new details; a new key gets a new bold box, with members
    /// added before groups. Boxes left in the old dictionary are removed from the panel, and the
    /// new dictionary replaces it. A key repeated in the lists makes temp.Add throw.
    /// </summary>
    private void UpdateMissingSPM(List<CheckBoxDetails> analyteGroups, List<CheckBoxDetails> analyteMembers)
    {
      Dictionary<string, CheckBox> temp = new Dictionary<string, CheckBox>();

      foreach(CheckBoxDetails mag in analyteMembers)
      {
        string key = mag.METHOD_ANALYTE_GROUP_CODE.ToUpper() + mag.CONTRACT_MAG_ID.ToUpper();
        if(_spmMagsCheckbox.ContainsKey(key))
        {
          _spmMagsCheckbox[key].Font = _boldFont;
          _spmMagsCheckbox[key].Tag = mag;
          temp.Add(key, _spmMagsCheckbox[key]);
          _spmMagsCheckbox.Remove(key);
        }
        else
        {
          CheckBox newCheckbox = new CheckBox();
          newCheckbox.Font = _boldFont;

          AssignMagDescToCheckbox(newCheckbox, mag);

          newCheckbox.Tag = mag;
          newCheckbox.AutoSize = true;
          _flowLayoutPanel.Controls.Add(newCheckbox);
          newCheckbox.CheckedChanged += new EventHandler(cb_CheckedChanged);
          temp.Add(key, newCheckbox);
        }
      }

      foreach(CheckBoxDetails mag in analyteGroups)
      {
        string key = mag.METHOD_ANALYTE_GROUP_CODE.ToUpper() + mag.CONTRACT_MAG_ID.ToUpper();
        if(_spmMagsCheckbox.ContainsKey(key))
        {
          _spmMagsCheckbox[key].Font = _boldFont;
          _spmMagsCheckbox[key].Tag = mag;
          temp.Add(key, _spmMagsCheckbox[key]);
          _spmMagsCheckbox.Remove(key);
        }
        else
        {
          CheckBox newCheckbox = new CheckBox();
          newCheckbox.Font = _boldFont;

          AssignMagDescToCheckbox(newCheckbox, mag);

          newCheckbox.Tag = mag;
          newCheckbox.AutoSize = true;
          _flowLayoutPanel.Controls.Add(newCheckbox);
          newCheckbox.CheckedChanged += new EventHandler(cb_CheckedChanged);
          temp.Add(key, newCheckbox);
        }
      }

      foreach(CheckBox cb in _spmMagsCheckbox.Values)
      {
        cb.CheckedChanged -= new EventHandler(cb_CheckedChanged);
        _flowLayoutPanel.Controls.Remove(cb);
      }

      _spmMagsCheckbox = temp;
    }

    public event EventHandler COCChanged;

    /// <summary>
    /// Writes a user's tick into the EDD and raises COCChanged. Checking adds a SampleCOCSPM_v1 row
    /// only when none matches the chain of custody, sample, group and, if set, MAG id. Clearing
    /// deletes all matching rows and, for each one, bottle rows for the sample and group: bottles
    /// without a contract MAG id are removed, and the rest only lose their chain_of_custody.
    /// COCChanged is raised whenever the table exists, even if the Tag holds no details.
    /// </summary>
    private void cb_CheckedChanged(object sender, EventArgs e)
    {
      if(!_loading)
      {
        CheckBox checkBox = sender as CheckBox;
        if(checkBox != null)
        {
          if(_edgeFormat != null && _edgeFormat.Edd != null && _edgeFormat.Edd.Tables.Contains(COC_SPM_TABLE))
          {
            if(checkBox.Tag != null && checkBox.Tag is CheckBoxDetails)
            {
              CheckBoxDetails details = (CheckBoxDetails)checkBox.Tag;
              List<DataRow> allRows = new List<DataRow>();
              string magId = string.Empty;
              if(!string.IsNullOrEmpty(details.CONTRACT_MAG_ID))
              {
                // Without a MAG id this clause is empty, so clearing a SetUp box deletes rows for
                // that group under every MAG id.
                magId = string.Format("and spm_contract_mag_id = '{0}'", details.CONTRACT_MAG_ID);
              }
              string args = string.Format("[{0}] = '{1}' and [{2}] = '{3}' and [{4}] = '{5}' {6}", 
                  "chain_of_custody", _cocId, "sys_sample_code", _sampleCode.Replace("'", "''"), 
                  "method_analyte_group_code", details.METHOD_ANALYTE_GROUP_CODE.Replace("'", "''"), magId);

              allRows = _edgeFormat.Edd.Tables[COC_SPM_TABLE].Select(args).ToList();
              if (checkBox.Checked)
              {
                if (allRows.Count == 0)
                {
                  AddSampleCOCRow(_edgeFormat, _cocId, _sampleCode, details.METHOD_ANALYTE_GROUP_CODE, null, details.CONTRACT_MAG_ID, _sampleRowId);
                }
              }
              else
              {
                foreach (var row in allRows)
                {
                  _edgeFormat.Edd.Tables[COC_SPM_TABLE].Rows.Remove(row);
                  row.Delete();
                  var bottlesRows = new List<DataRow>();
                  string contactMag = string.Empty;
                  if (!string.IsNullOrEmpty(details.CONTRACT_MAG_ID))
                  {
                    // The bottle filter matches the MAG column here, while the removal test below
                    // reads spm_contract_mag_id.
                    contactMag = string.Format("and MAG = '{0}'", details.CONTRACT_MAG_ID.Replace("'", "''"));
                  }
                  if(_edgeFormat.Edd.Tables.Contains(COC_BOTTLE_TABLE))
                  {
                    bottlesRows = _edgeFormat.Edd.Tables[COC_BOTTLE_TABLE].Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' {2}", _sampleCode.Replace("'", "''"), details.METHOD_ANALYTE_GROUP_CODE.Replace("'", "''"), contactMag)).ToList();
                    foreach (var bottleRow in bottlesRows)
                    {
                      if(bottleRow.IsNull("spm_contract_mag_id") || string.IsNullOrEmpty(bottleRow["spm_contract_mag_id"].ToString()))
                      {
                        _edgeFormat.Edd.Tables[COC_BOTTLE_TABLE].Rows.Remove(bottleRow);
                        bottleRow.Delete();
                      }
                      else
                      {
                        bottleRow["chain_of_custody"] = DBNull.Value;
                      }
                    }
                  }
                }
              }
            }
            if(COCChanged != null)
            {
              COCChanged(this, new EventArgs());
            }
          }
        }
      }
    }

    /// <summary>
    /// Label is the group code, with the contract MAG remark in brackets, for example "Metals
    /// (dissolved)", only when COCDescVisible is set, the box has a MAG id and that id is found in
    /// ContractMagSPM_v1.
    /// </summary>
    private void AssignMagDescToCheckbox(CheckBox cb, CheckBoxDetails checkBoxDetails)
    {
      if(_edgeFormat.Edd.Tables.Contains("ContractMagSPM_v1") && OptionsEdge.GetInstance().COCDescVisible && !string.IsNullOrEmpty(checkBoxDetails.CONTRACT_MAG_ID))
      {
        DataRow[] cmsRows = _edgeFormat.Edd.Tables["ContractMagSPM_v1"].Select(string.Format("[spm_contract_mag_id] = '{0}'", checkBoxDetails.CONTRACT_MAG_ID));
        if (cmsRows.Count() > 0)
        {
          string rem = cmsRows[0]["remark"].ToString();
          cb.Text = checkBoxDetails.METHOD_ANALYTE_GROUP_CODE + " (" + rem + ")";
        }
        else
        {
          cb.Text = checkBoxDetails.METHOD_ANALYTE_GROUP_CODE;
        }
      }
      else
      {
        cb.Text = checkBoxDetails.METHOD_ANALYTE_GROUP_CODE;
      }
    }

    /// <summary>
    /// Adds one SampleCOCSPM_v1 row unless one already exists for the sample, group and chain of
    /// custody, narrowed by MAG id when one is given. After adding, matching bottle rows are
    /// stamped with the chain of custody. When no MAG id is given, an existing row for that group
    /// under any MAG id counts as a match, and every bottle row for the sample and group is
    /// stamped.
    /// </summary>
    public static void AddSampleCOCRow(SyreRa.EDGE.Format edgeFormat, string cocId, string sampleCode, string magAnalyte, string analyteParent, string contactMagId, string parentRowId)
    {
      //Check to see if a sample coc SPM already exists.
      List<DataRow> existingRows = new List<DataRow>();
      if (!string.IsNullOrEmpty(contactMagId))
      {
        existingRows = edgeFormat.Edd.Tables[COC_SPM_TABLE].Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and chain_of_custody = '{2}' and spm_contract_mag_id = '{3}'", sampleCode.Replace("'", "''"), magAnalyte.Replace("'", "''"), cocId, contactMagId)).ToList();
      }
      else
      {
        existingRows = edgeFormat.Edd.Tables[COC_SPM_TABLE].Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and chain_of_custody = '{2}'", sampleCode.Replace("'", "''"), magAnalyte.Replace("'", "''"), cocId)).ToList();
      }

      if (existingRows.Count() == 0)
      {
        DataRow row = edgeFormat.Edd.Tables[COC_SPM_TABLE].NewRow();
        // Links the new row to the parent sample row whose id DisplayData or UpdateSampleCode
        // stored.
        row["EDGE_parent_rowID"] = parentRowId;
        row["chain_of_custody"] = cocId;
        row["sys_sample_code"] = sampleCode;
        row["method_analyte_group_code"] = magAnalyte;

        if (!string.IsNullOrEmpty(analyteParent))
        {
          row["parent_mag"] = analyteParent;
        }
        if (!string.IsNullOrEmpty(contactMagId))
        {
          row["spm_contract_mag_id"] = contactMagId;
        }

        edgeFormat.Edd.Tables[COC_SPM_TABLE].Rows.Add(row);

        if(edgeFormat.Edd.Tables.Contains(COC_BOTTLE_TABLE))
        {
          if (!string.IsNullOrEmpty(contactMagId))
          {
            var bottleRow = edgeFormat.Edd.Tables[COC_BOTTLE_TABLE].Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}' and spm_contract_mag_id = '{2}'", sampleCode.Replace("'", "''"), magAnalyte.Replace("'", "''"), contactMagId.Replace("'", "''")));
            foreach (var row2 in bottleRow)
            {
              row2["chain_of_custody"] = cocId;
            }
          }
          else
          {
            var bottleRow = edgeFormat.Edd.Tables[COC_BOTTLE_TABLE].Select(string.Format("sys_sample_code = '{0}' and method_analyte_group_code = '{1}'", sampleCode.Replace("'", "''"), magAnalyte.Replace("'", "''")));
            foreach (var row2 in bottleRow)
            {
              row2["chain_of_custody"] = cocId;
            }
          }
        }
      }
    }

    public void CheckTheMagCheckbox(string sampleCode)
    {
      
    }

    /// <summary>
    /// Adds a pinned box for a group not yet shown; an existing key, pinned or from SetUp, is left
    /// as it is, so the call can be repeated.
    /// </summary>
    public void AddMagCheckBox(string mag)
    {
      string key = mag.ToUpper();

      if (!_magsCheckbox.ContainsKey(key))
      {
        CreateMagCheckBox(key, mag);
        _pinMagsCheckbox.Add(key);
      }
    }

    /// <summary>
    /// Only pinned boxes are removed, whatever their tick; a SetUp box with the same key stays.
    /// </summary>
    public void RemoveMagCheckBox(string mag)
    {
      string key = mag.ToUpper();

      if ( _magsCheckbox.ContainsKey(key) &&  _pinMagsCheckbox.Contains(key))
      {
        _pinMagsCheckbox.Remove(key);

        _magsCheckbox[key].CheckedChanged -= new EventHandler(cb_CheckedChanged);
        _flowLayoutPanel.Controls.Remove(_magsCheckbox[key]);
        _magsCheckbox.Remove(key);
      }
    }

    /// <summary>
    /// Walks the pin list backwards because entries are removed while looping. A pinned box is
    /// dropped only when its key is not in pinList and it is unticked. Keys are upper case and
    /// List.Contains is case-sensitive, so pinList must hold upper-case names, for example "LEAD"
    /// keeps the "LEAD" box but "lead" does not.
    /// </summary>
    public void RefreshCheckBoxList(List<string> pinList)
    {
      for (int i = _pinMagsCheckbox.Count-1; i >= 0 ; i--)
      {
        string temp = _pinMagsCheckbox[i];
        if (!pinList.Contains(temp) && !_magsCheckbox[temp].Checked)
        {
          _pinMagsCheckbox.Remove(temp);

          _magsCheckbox[temp].CheckedChanged -= new EventHandler(cb_CheckedChanged);
          _flowLayoutPanel.Controls.Remove(_magsCheckbox[temp]);
          _magsCheckbox.Remove(temp);
        }
      }
    }

    /// <summary>
    /// Disposes the designer container; the child boxes go with the panel through the base Dispose.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Designer layout: one auto-sized flow panel anchored to the top, left and right edges, which
    /// wraps the boxes as they are added.
    /// </summary>
    private void InitializeComponent()
    {
      this._flowLayoutPanel = new FlowLayoutPanel();
      this.SuspendLayout();
      // 
      // _flowLayoutPanel
      // 
      this._flowLayoutPanel.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
      this._flowLayoutPanel.AutoSize = true;
      this._flowLayoutPanel.Location = new Point(0, 0);
      this._flowLayoutPanel.Name = "_flowLayoutPanel";
      this._flowLayoutPanel.Size = new Size(659, 41);
      this._flowLayoutPanel.TabIndex = 0;
      // 
      // COCSelector
      // 
      this.AutoScaleDimensions = new SizeF(6F, 13F);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.Controls.Add(this._flowLayoutPanel);
      this.Name = "COCSelector";
      this.Size = new Size(659, 44);
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
