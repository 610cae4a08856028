/*
 * A flow panel that builds one single-line text box proxy control per parameter and shows the
 * result rows of the current parent record in them. Setup rebuilds the controls from one of two
 * sources: rows of a reference table filtered by a context value, or a supplied list of code and
 * label pairs. Each control is keyed by its param code in a dictionary and carries the same code
 * in its Tag. DisplayData resets and enables the controls for a parent row, records that row's key
 * and routes each matching result row to its control. When the user types where no result row
 * exists, the binder event creates one from the recorded key, so DisplayData has to run before
 * entry.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using SyreRa.EDGE;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win;

namespace EDGE.CustomForms.Controls
{
	public class ParametersControl : FlowLayoutPanel
	{
        /// <summary>
        /// One parameter for the list-driven setup: ParamCode becomes the dictionary key and Tag,
        /// DisplayString becomes the label.
        /// </summary>
        [Serializable()]
        public struct ParamCodeData
        {
            public string ParamCode;
            public string DisplayString;
        }

        #region Private Variables
        
        // fields in the Equis tables
		const string EQUIS_PARAM_CODE = "param_code";
		const string EQUIS_PARAM_DESC = "param_desc";
		const string EQUIS_CONTEXT_COLUMN = "context";

        /// <summary>
        /// Param code to its control, filled by Setup and read by DisplayData to route result rows.
        /// </summary>
        Dictionary<string, ProxyControl> proxyControls = new Dictionary<string,ProxyControl>();
		/// <summary>
		/// Key of the parent row last given to DisplayData; null until then or after a null row,
		/// and written into the key column of rows created on entry.
		/// </summary>
		string _currentParentKey = null;
        /// <summary>
        /// Result-table column names; the value column is bound to every proxy control as its
        /// section field, and the code column is filled on new rows.
        /// </summary>
        string _paramCode = EQUIS_PARAM_CODE;
        string _paramValue = "param_value";
        List<ParamCodeData> _paramCodes = new List<ParamCodeData>();
 
		#endregion

        #region Public Properties

        public Format EdgeFormat
		{
			get { return _edgeFormat; }
			set { _edgeFormat = value; }
		} Format _edgeFormat;

		// Table containing the actual results
		public string TableName { get; set; }

		public string TableParamCode
		{
			get { return _paramCode; }
			set { _paramCode = value; }
		}

		public string TableParamValue
		{
			get { return _paramValue; }
			set { _paramValue = value; }
		}

		// Table Containing the list of available params
		public string ReferenceTableName { get; set; }

		// Key of what to display for the reference table query
		public string ContextKey { get; set; }

		public bool SameWidths { get; set; }

		public string KeyColumn { get; set; }

        public List<ParamCodeData> ParamCodes
        {
            get { return _paramCodes; }
            set { _paramCodes = value; }
        }



		#endregion

		#region Public Methods

		/// <summary>
		/// EdgeFormat is null here, so Setup adds nothing; the properties must be set and Setup
		/// called again.
		/// </summary>
		public ParametersControl()
		{
			Setup();
		}

		public ParametersControl(Format edgeFormat, string tableName, string referenceTableName, string contextKey, string keyColumn)
		{
			this.EdgeFormat = edgeFormat;
			this.TableName = tableName;
			this.ReferenceTableName = referenceTableName;
			this.ContextKey = contextKey;
			this.KeyColumn = keyColumn;
			Setup();
		}


        /// <summary>
        /// A null list keeps the empty default list, and with no ReferenceTableName set, Setup
        /// takes the list branch.
        /// </summary>
        public ParametersControl(Format edgeFormat, string tableName, List<ParamCodeData> paramCodes, string keyColumn)
        {
            
            EdgeFormat = edgeFormat;
            TableName = tableName;
            if (paramCodes != null)
                ParamCodes = paramCodes;
            KeyColumn = keyColumn;
            Setup();
        }

        /// <summary>
        /// Clearing first lets Setup be called again without leaving old controls or keys; a
        /// non-null ReferenceTableName takes priority and the code list is then ignored.
        /// </summary>
        public void Setup()
        {

            //Clear Controls
            this.Controls.Clear();
            proxyControls.Clear();
            
            if (EdgeFormat != null)
			{
                //Setup with Reference Table and Context Key
                if (ReferenceTableName != null)
                { 

                    // If the reference table or its context column is missing, no controls are
                    // built and no error is raised.
                    if (EdgeFormat.Rvf.Tables.Contains(ReferenceTableName) && EdgeFormat.Rvf.Tables[ReferenceTableName].Columns.Contains(EQUIS_CONTEXT_COLUMN))
				{
						// Single quotes are doubled to keep the filter literal intact, so a
						// context of a'b gives the filter [context] = 'a''b'.
						DataRow[] chems = EdgeFormat.Rvf.Tables[ReferenceTableName].Select(String.Format("[{0}] = '{1}'", EQUIS_CONTEXT_COLUMN, this.ContextKey == null ? null : this.ContextKey.Replace("'", "''")));
						for (int i = 0; i < chems.Length; ++i)
						{
							// create the proxy control and initialize it
							ProxyControl pc = new ProxyControl();
							pc.Name = "proxyControl" + i;
							pc.ProxyControlType = ProxyControl.ControlType.TextBox;
							pc.ProxyDefaultTextboxWidth = null;
							if (!chems[i].IsNull(EQUIS_PARAM_DESC))
							{
								pc.ProxyLabelOverride = chems[i][EQUIS_PARAM_DESC].ToString();
							}
							else
							{
								pc.ProxyLabelOverride = chems[i][EQUIS_PARAM_DESC].ToString();
							}
							pc.ProxyLayout = ProxyControl.Layout.SideBySide;
							pc.ProxyMultiLineTextBox = false;
							pc.ProxySectionField = this._paramValue;
                            pc.ProxySectionName = TableName;
							pc.ProxySizeMethod = ProxyControl.SizeMethod.Auto;
							pc.RadioCheckDisplayText = true;
							pc.Margin = new Padding(0, 3, 0, 3);
							pc.RadioCheckTextAbove = false;
							// Width is taken from the panel at the time Setup runs.
							pc.Size = new Size(this.Width, 22);
							pc.TabIndex = i;
							pc.EdgeFormat = this.EdgeFormat;
							pc.Tag = chems[i][EQUIS_PARAM_CODE].ToString();
							this.Controls.Add(pc);
							// Dictionary.Add throws on a duplicate param code, after the control
							// has already been added to the panel.
							proxyControls.Add(chems[i][EQUIS_PARAM_CODE].ToString(), pc);
							
							// subscribe to events
							if (pc.ProxyControlRowBinder != null)
							{
								// Lets the binder accept typing with no bound row and raise the
								// event below so this panel can create that row.
								pc.ProxyControlRowBinder.AllowNoRowDataEntry = true;
								pc.ProxyControlRowBinder.NoRowPresentForDataEntry += new IControlRowBinder.NoRowPresentForDataEntryEventHandler(ProxyControlRowBinder_NoRowPresentForDataEntry);
							}
							// disable in viewmode (since no one is there to listen to us)
							pc.Enabled = false;
						}

				    }
              
                }
                else //Setup with Param Codes and Name
                {
                    // Mirrors the reference-table branch, taking the label and code from the
                    // supplied list.
                    for (int i = 0; i < this._paramCodes.Count; i++)
                    {
                        // create the proxy control and initialize it
                        ProxyControl pc = new ProxyControl();
                        pc.Name = "proxyControl" + i;
                        pc.ProxyControlType = ProxyControl.ControlType.TextBox;
                        pc.ProxyDefaultTextboxWidth = null;
                        pc.ProxyLabelOverride = this._paramCodes[i].DisplayString;
                        pc.ProxyLayout = ProxyControl.Layout.SideBySide;
                        pc.ProxyMultiLineTextBox = false;
                        pc.ProxySectionField = this._paramValue;
                        pc.ProxySectionName = TableName;
                        pc.ProxySizeMethod = ProxyControl.SizeMethod.Auto;
                        pc.RadioCheckDisplayText = true;
                        pc.Margin = new Padding(0, 3, 0, 3);
                        pc.RadioCheckTextAbove = false;
                        pc.Size = new Size(this.Width, 22);
                        pc.TabIndex = i;
                        pc.EdgeFormat = this.EdgeFormat;
                        pc.Tag = this._paramCodes[i].ParamCode;
                        this.Controls.Add(pc);
                        proxyControls.Add(this._paramCodes[i].ParamCode , pc);

                        // subscribe to events
                        if (pc.ProxyControlRowBinder != null)
                        {
                            pc.ProxyControlRowBinder.AllowNoRowDataEntry = true;
                            pc.ProxyControlRowBinder.NoRowPresentForDataEntry += new IControlRowBinder.NoRowPresentForDataEntryEventHandler(ProxyControlRowBinder_NoRowPresentForDataEntry);
                        }
                        // disable in viewmode (since no one is there to listen to us)
                        pc.Enabled = false;
                    }
                }

            }
		}

		#endregion

		/// <summary>
		/// Walks three parents up from the bound inner control to reach the owning proxy control,
		/// whose Tag holds the param code, then builds a result row from the current parent key and
		/// that code.
		/// </summary>
		void ProxyControlRowBinder_NoRowPresentForDataEntry(ref IControlRowBinder sender, string value)
		{
			if (sender != null && sender.Control != null && sender.Control.Parent != null && sender.Control.Parent.Parent != null && sender.Control.Parent.Parent.Parent != null)
			{
				ProxyControl parent = sender.Control.Parent.Parent.Parent as ProxyControl;
				if (parent != null)
				{
					// we need to add a new row
					DataRow newRow = EdgeFormat.Edd.Tables[TableName].NewRow();
					// Controls are only enabled after DisplayData received a row, which is when
					// this key is set.
					newRow[KeyColumn] = this._currentParentKey;
					// set the param_code
					newRow[_paramCode] = parent.Tag.ToString();
					// let the sender populate the row
					sender.PopulateRow(ref newRow);
					// add the row to the result table
					EdgeFormat.Edd.Tables[TableName].Rows.Add(newRow);
					// tell the sender to display the data
					DataRow[] displayRows = { newRow };
					// Showing the new row binds the control to it, so later edits go to that row
					// instead of raising this event again.
					sender.DisplayRows(ref displayRows);
				}
			}
		}

		/// <summary>
		/// Every control is reset first; a null row leaves them all empty and disabled.
		/// </summary>
		public void DisplayData(DataRow dataRow)
		{
			_currentParentKey = null;
			bool enable = dataRow != null;
			foreach (KeyValuePair<string, ProxyControl> kvp in proxyControls)
			{
				kvp.Value.Reset();
				kvp.Value.Enabled = enable;
			}
            
			// With a row given but the result table or key column missing, the controls stay
			// enabled and empty.
			if (enable && EdgeFormat.Edd.Tables.Contains(TableName) && EdgeFormat.Edd.Tables[TableName].Columns.Contains(KeyColumn))
			{
                // The key is compared as text, so a key of 42 gives the filter [key] = '42'.
                _currentParentKey = dataRow[KeyColumn].ToString();
				
				foreach(DataRow row in EdgeFormat.Edd.Tables[TableName].Select(String.Format("[{0}] = '{1}'", KeyColumn, _currentParentKey.Replace("'", "''"))))
				{
					// Result rows whose code has no control are skipped.
					if (proxyControls.ContainsKey(row[_paramCode].ToString()))
					{
						proxyControls[row[_paramCode].ToString()].DisplayRow(row);
					}
				}
				
			}
		}

	}
}
