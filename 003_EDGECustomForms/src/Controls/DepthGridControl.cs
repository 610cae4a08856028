/*
 * Draws a depth chart for one location as a WinForms user control. A left column shows whole-foot
 * tick labels, and to its right each format section gets a column where its rows become bordered
 * labels placed and sized by their top and bottom depths. RefreshForm is the entry point: it
 * disposes the previous child controls and fonts, finds the largest bottom depth among the
 * location's rows, optionally resizes the control, then calls DrawDepthColumn and DrawSection.
 * Clicking a row label or a section's New button opens a DataInput dialog on that row, removes the
 * row when the dialog returns Abort, and redraws through RefreshForm with the stored sections and
 * location code. EDGEFormat must be set before RefreshForm runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using SyreRa.EDGE;
using SyreRa.EDGE.Forms;
using EDGE.CustomForms.Forms;
using Infragistics.Win.Misc;
using SyreRa.EDGE.Helpers;

namespace EDGE.CustomForms.Controls
{
	public class DepthGridControl : UserControl
	{
		/// <summary>
		/// Space kept at the top for section titles and at the bottom for the New and End buttons;
		/// both are subtracted from the height before computing pixels per foot.
		/// </summary>
		private const int HEADER_HEIGHT = 22;
		private const int FOOTER_HEIGHT = 60;
		public const string COLUMN_SYS_LOC_CODE = "SYS_LOC_CODE";
		public const string COLUMN_TASK_CODE = "TASK_CODE";
		public Format EDGEFormat { get; set; }
		/// <summary>
		/// Share of the inner width given to the depth column, applied with integer math: an inner
		/// width of 621 at 10 percent gives 621 / 100 * 10 = 60, not 62.
		/// </summary>
		public int DepthWidthPercent { get; set; }
		private bool _autoExpandHeight = false;
		[Description("Set to true to automatically expand the height of the control based on the max depth.")]
		public bool AutoExpandHeight
		{ get { return _autoExpandHeight; } set { _autoExpandHeight = value; } }

        /// <summary>
        /// Controls ratio between the height of the control and the max depth shown
        /// Defaults to 50 to provider legibility to the user
        /// </summary>
        private int _autoHeightSize = 50;

        /// <summary>
        /// Determines ratio between the height of the control and the max depth shown
        /// </summary>
        [Description("Determine ratio between the height of the control and the max depth shown")]
        public int AutoHeightSize { get { return _autoHeightSize; } set { _autoHeightSize = value; } }

		/// <summary>
		/// One chart column, serialized as a pipe-separated string by ToString and read back by
		/// Parse.
		/// </summary>
		public class FormatSection
		{
			public string SectionName;
			public string SectionDisplayName;
			public int WidthPercent;
			public string TopDepthField;
			public string BottomDepthField;
			/// <summary>
			/// ARGB integer passed to Color.FromArgb when OverrideColor is null.
			/// </summary>
			public int BackColor;
			public delegate Color OverrideColorMethod(Format edgeFormat, DataRow dr);
			public OverrideColorMethod OverrideColor;
			public List<string> FieldsDisplay;
			public bool ShowFieldNames = true;
			public bool ShowNewButton = true;

			/// <summary>
			/// Parse the strings producing a valid format and the section
			/// width integer percentage.
			/// </summary>
			/// <param name="s">string to parse</param>
			/// <param name="formatSection">out - format section containing parsed information</param>
			/// <returns>true - successfully parsed</returns>
			public static bool Parse(string s, out FormatSection formatSection)
			{
				// Needs at least six fields, the first an integer. For example
				// "30|Samples|TOP|BOT|Sample Log|-1|A|B" gives width 30, table Samples, depth
				// fields TOP and BOT, title Sample Log, back color -1 and display fields A and B.
				// On failure the out value is still a new, empty section and false is returned.
				bool success = false;
				List<string> formats = s.Split('|').ToList();
				int result = 100;
				if (formats.Count > 5 && int.TryParse(formats[0], out result))
				{
					formatSection = new FormatSection();
					formatSection.WidthPercent = result;
					formatSection.SectionName = formats[1];
					formatSection.TopDepthField = formats[2];
					formatSection.BottomDepthField = formats[3];
					formatSection.SectionDisplayName = formats[4];
					// A non-numeric color field leaves BackColor at 0 without failing the parse.
					int.TryParse(formats[5], out formatSection.BackColor);
					// Whatever follows the first six entries, possibly nothing, becomes the
					// display field list.
					formats.RemoveRange(0, 6);
					formatSection.FieldsDisplay = formats;
					success = true;
				}
				else
				{
					formatSection = new FormatSection();
				}

				return success;
			}

			/// <summary>
			/// Writes fields in the order Parse reads them. OverrideColor, ShowFieldNames and
			/// ShowNewButton are not written, so a parsed section has their defaults.
			/// </summary>
			public override string ToString()
			{
				StringBuilder value = new StringBuilder();
				value.Append(WidthPercent); //0
				value.Append("|" + SectionName); //1
				value.Append("|" + TopDepthField);//2
				value.Append("|" + BottomDepthField);//3
				value.Append("|" + SectionDisplayName);//4
				value.Append("|" + BackColor.ToString());//5
				if (FieldsDisplay != null)
				{
					foreach (string columnName in FieldsDisplay)
					{
					value.Append("|" + columnName);//6+
					}
				}
				return value.ToString();
			}

		}
		/// <summary>
		/// Carries the row and section it was drawn from so LabelClick can open that row for
		/// editing.
		/// </summary>
		public class SectionLabel : Label
		{
			public FormatSection FormatSection { get; set; }
			public DataRow Row { get; set; }
		}

		private List<FormatSection> _sections = new List<FormatSection>();

		private string _sysLocCode = string.Empty;
		private IContainer components;

		/// <summary>
		/// Only row labels are SectionLabel; headers and depth ticks are plain Label, so this is
		/// true only when at least one row was drawn.
		/// </summary>
		public bool DataPresent
        {
			get
            {
				return this.Controls.OfType<SectionLabel>().Count() > 0;
            }
        }

		public DepthGridControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Redraw the entire form.
		/// </summary>
		/// <param name="Sections"></param>
		public void RefreshForm(List<FormatSection> Sections, string sysLocCode)
		{
			_sysLocCode = sysLocCode;
			_sections = Sections;
			foreach (Label l in this.Controls.OfType<Label>())
			{
				l.Click -= LabelClick;
			}
			List<Control> oldControls = this.Controls.Cast<Control>().ToList();
			// Each drawn label gets its own bold Font, so those fonts are gathered before the
			// controls are disposed; fonts shared with the control itself are left alone.
			List<Font> oldFonts = oldControls.Where(c => !ReferenceEquals(c.Font, this.Font))
				.Select(c => c.Font).Distinct().ToList();
			this.Controls.Clear();
			foreach (Control c in oldControls)
			{
				c.Dispose();
			}
			foreach (Font f in oldFonts)
			{
				f.Dispose();
			}

			// With no location the control is left empty and disabled.
			if (string.IsNullOrEmpty(sysLocCode))
			{
				Enabled = false;
				return;
			}
			Enabled = true;

			double totalSectionWidthPercent = 0;
			double maxDepth = 0;
			double depth = 0;
			// get the total section width and max depth from dataset
			foreach (FormatSection section in Sections)
			{
				// Sections whose table lacks SYS_LOC_CODE get no width share here and are skipped
				// again when drawing.
				if (EDGEFormat.Edd.Tables[section.SectionName].Columns.Contains(COLUMN_SYS_LOC_CODE))
				{
					totalSectionWidthPercent += section.WidthPercent;
					// Single quotes are doubled for the filter expression, so a code A'1 becomes
					// 'A''1'.
					foreach (DataRow dr in
						EDGEFormat.Edd.Tables[section.SectionName].Select(string.Format(@"{0} = '{1}'"
							, COLUMN_SYS_LOC_CODE, sysLocCode.Replace("'", "''"))))
					{
						// Non-numeric bottom depths are ignored.
						if (double.TryParse(dr[section.BottomDepthField].ToString(), out depth) && depth > maxDepth)
						{
							maxDepth = depth;
						}
					}
				}
			}
			// Keeps the divisor Math.Ceiling(maxDepth) non-zero in DrawDepthColumn and
			// DrawSection.
			if (maxDepth == 0)
			{
				maxDepth = 1; //Minimum depth of one foot.
			}
			//Resize the control based on the amount of depth if requested.
			if (AutoExpandHeight)
			{
				// For example, AutoHeightSize 50 and max depth 7.2 give 50 * 8 + 22 + 60 = 482
				// pixels.
				this.Height = AutoHeightSize * (int)Math.Ceiling(maxDepth) + HEADER_HEIGHT + FOOTER_HEIGHT;
			}

			DrawDepthColumn(maxDepth);

			// draw the lables
			int currentXPosition = (this.Width - this.Padding.Left - this.Padding.Right) / 100 * DepthWidthPercent;
			// The remaining width is split in proportion to WidthPercent over the total, so the
			// percents need not sum to 100. With 561 pixels and percents 30 and 70, the columns
			// get 168 and 392.
			double widthToDraw = (this.Width - this.Padding.Left - this.Padding.Right - currentXPosition);
			foreach (FormatSection section in Sections)
			{
				if (EDGEFormat.Edd.Tables[section.SectionName].Columns.Contains(COLUMN_SYS_LOC_CODE))
				{
					int sectionWidth = (int)(widthToDraw / totalSectionWidthPercent * section.WidthPercent);
					DrawSection(this, EDGEFormat, section, currentXPosition, sectionWidth, maxDepth, sysLocCode);
					currentXPosition += sectionWidth;
				}
			}
		}


		/// <summary>
		/// Method allows you to temporarily hide New button that can be on charts.
		/// </summary>
		/// <param name="hide">true - hide</param>
		public void HideButtons(bool hide)
		{
			// Affects every UltraButton, so both the section New buttons and the End button.
			foreach (UltraButton button in this.Controls.OfType<UltraButton>())
			{
				button.Visible = !hide;
			}
		}

		#region IDepthGridMethods

		/// <summary>
		/// Does nothing unless the table and both depth columns exist.
		/// </summary>
		private void DrawSection(Control control, Format edgeFormat, FormatSection section, int currentXPosition, int sectionWidth, double maxDepth, string sysLocCode)
		{
			if (maxDepth > 0
				&& edgeFormat.Edd.Tables.Contains(section.SectionName)
				&& edgeFormat.Edd.Tables[section.SectionName].Columns.Contains(section.TopDepthField)
				&& edgeFormat.Edd.Tables[section.SectionName].Columns.Contains(section.BottomDepthField))
			{
				// Integer division, matching footHeight in DrawDepthColumn so row edges line up
				// with the tick labels. For example, (502 - 82) / ceil(7.2) = 420 / 8 = 52, not
				// 52.5.
				double pixelsPerFoot = (control.Height - control.Padding.Top - control.Padding.Bottom
					- HEADER_HEIGHT - FOOTER_HEIGHT) / ((int)Math.Ceiling(maxDepth));

				// add section labels
				Label lbl = new Label();
				lbl.Location = new Point(currentXPosition, Padding.Top);
				lbl.Size = new Size(sectionWidth, HEADER_HEIGHT);
				lbl.Text = section.SectionDisplayName;
				// A new font per label; RefreshForm disposes it on the next redraw.
				lbl.Font = new Font("Microsoft Sans Serif", lbl.Font.Size, FontStyle.Bold, GraphicsUnit.Point, 0);
				lbl.TextAlign = ContentAlignment.MiddleCenter;
				this.Controls.Add(lbl);


				double top = 0;
				double bottom = 0;
				foreach (DataRow dr in
					edgeFormat.Edd.Tables[section.SectionName].Select(string.Format(@"{0} = '{1}'"
						, COLUMN_SYS_LOC_CODE, sysLocCode.Replace("'", "''"))))
				{

					// Rows with a null or non-numeric depth are not drawn.
					if (!dr.IsNull(section.TopDepthField) && !dr.IsNull(section.BottomDepthField)
						&& double.TryParse(dr[section.TopDepthField].ToString(), out top)
						&& double.TryParse(dr[section.BottomDepthField].ToString(), out bottom))
					{

						SectionLabel drawnLabel = new SectionLabel();
						if (section.OverrideColor != null)
						{
							drawnLabel.BackColor = section.OverrideColor(edgeFormat, dr);
						}
						else
						{
							drawnLabel.BackColor = Color.FromArgb(section.BackColor);
						}
						// For example, top 2.5 at 52 pixels per foot places the label 22 + 130 =
						// 152 pixels below the top padding.
						drawnLabel.Location = new Point(currentXPosition, control.Padding.Top
							+ HEADER_HEIGHT + (int)(top * pixelsPerFoot));
						// AutoSize is turned on so that, once added, the label's height shows what
						// the text needs, which is compared with the depth span below.
						drawnLabel.AutoSize = true;
						drawnLabel.BorderStyle = BorderStyle.FixedSingle;

						// For example, a row from 2.5 to 4 at 52 pixels per foot is 78 pixels
						// tall.
						int height = (int)((bottom - top) * pixelsPerFoot);

						// add display fields for this row
						StringBuilder sb = new StringBuilder();
						if (section.FieldsDisplay != null)
						{
							foreach (string field in section.FieldsDisplay)
							{
								sb.AppendLine(edgeFormat.Config.GetColumnCaption(section.SectionName, field)
									+ ": " + dr[field].ToString());
							}
						}
						drawnLabel.Row = dr;
						drawnLabel.FormatSection = section;
						drawnLabel.Text = sb.ToString();
						drawnLabel.Click += LabelClick;
						control.Controls.Add(drawnLabel);
						// If one field per line doesn't fit the depth span, the fields are joined
						// on a single line separated by semicolons.
						if (drawnLabel.Size.Height > height)
						{
							sb.Clear();
							if (section.FieldsDisplay != null)
							{
								foreach (string field in section.FieldsDisplay)
								{
									if (sb.Length > 0)
									{
										sb.Append(";  ");
									}
									sb.Append(edgeFormat.Config.GetColumnCaption(
										section.SectionName, field) + ": " + dr[field].ToString());
								}
							}
							drawnLabel.Text = sb.ToString();
						}
						//Reset the size after autosizing.
						drawnLabel.AutoSize = false;
						drawnLabel.Size = new Size(sectionWidth, height);

					}
				}
				// add new button for this section
				if (section.ShowNewButton)
				{
					UltraButton newButton = new UltraButton();
					newButton.Tag = section;
					newButton.Text = @"New";
					newButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
					newButton.ImageSize = new Size(32, 32);
					Infragistics.Win.Appearance a = new Infragistics.Win.Appearance();
					a.ImageHAlign = Infragistics.Win.HAlign.Center;
					a.ImageVAlign = Infragistics.Win.VAlign.Top;
					a.TextVAlignAsString = @"Middle";
					a.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent;
					a.Image = Properties.Resources.Add_New;
					newButton.Appearance = a;

					// Centred at 56 pixels wide; a narrower column shrinks it to the column width
					// minus 4 with a 2-pixel margin, so a 50-pixel column gets a 46-pixel button
					// at x + 2.
					int newButtonWidth = 56;
					int newButtonX = currentXPosition;
					if (sectionWidth < newButtonWidth + 4)
					{
						newButtonWidth = sectionWidth - 4;
						newButtonX += 2;
					}
					else
					{
						newButtonX += (sectionWidth - newButtonWidth) / 2;
					}
					newButton.Location = new Point(newButtonX
						, control.Height - control.Padding.Bottom - FOOTER_HEIGHT + 4);
					newButton.Size = new Size(newButtonWidth, 54);
					control.Controls.Add(newButton);
					// The Tag set above lets SectionAddClick know which section's table gets the
					// new row.
					newButton.Click += SectionAddClick;
				}

			}
		}

		/// <summary>
		/// Draws one label per whole foot from 0 to Math.Ceiling(maxDepth), both included, so 7.2
		/// feet gives nine labels, 0 through 8.
		/// </summary>
		private void DrawDepthColumn(double maxDepth)
		{
			if (maxDepth > 0)
			{
				int width = (this.Width - this.Padding.Left - this.Padding.Right)
					/ 100 * DepthWidthPercent;

				int foot = (int)Math.Ceiling(maxDepth);
				int footHeight = (this.Height - this.Padding.Top - this.Padding.Bottom
					- HEADER_HEIGHT - FOOTER_HEIGHT) / (foot);
				int heightOffset = 0;
                for (int i = 0; i < foot + 1; i++)
                {
                        Label depthLabel = new Label();
                        depthLabel.TextAlign = ContentAlignment.MiddleCenter;
                        depthLabel.Text = i.ToString() + "-";
                        depthLabel.Font = new Font("Microsoft Sans Serif", depthLabel.Font.Size,
                            FontStyle.Bold, GraphicsUnit.Point, 0);
						// Lifts each 22-pixel label so it sits roughly centred on its foot line.
						heightOffset = -12;
                        depthLabel.Location = new Point(this.Padding.Left,
                            this.Padding.Top + HEADER_HEIGHT + i * footHeight + heightOffset);
                        depthLabel.Size = new Size(width, HEADER_HEIGHT);
                        this.Controls.Add(depthLabel);
                }

				// add end button
				UltraButton endButton = new UltraButton();
				endButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
				endButton.ImageSize = new Size(32, 32);
				Infragistics.Win.Appearance a = new Infragistics.Win.Appearance();
				a.ImageHAlign = Infragistics.Win.HAlign.Center;
				a.ImageVAlign = Infragistics.Win.VAlign.Top;
				a.TextVAlignAsString = @"Middle";
				a.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent;
				a.Image = Properties.Resources.End;
				endButton.Appearance = a;
				endButton.Text = @"End";
				int newEndButtonWidth = 56;
				int newEndButtonX = this.Padding.Left;
				if (width < newEndButtonWidth + 4)
				{
					newEndButtonWidth = width - 4;
					newEndButtonX += 2;
				}
				else
				{
					newEndButtonX += (width - newEndButtonWidth) / 2;
				}
				endButton.Location = new Point(newEndButtonX, this.Height - this.Padding.Bottom
					- FOOTER_HEIGHT + 4);
				endButton.Size = new Size(newEndButtonWidth, 54);
				this.Controls.Add(endButton);
				endButton.Click += EndClick;
				// The last tick label reaches about 10 pixels past the last foot line into the
				// footer, so the button is raised above it.
				endButton.BringToFront();

			}

		}
		#region button clicks
		/// <summary>
		/// Builds a new row with the location code, an optional task code and column defaults. The
		/// row is added to the table before the dialog opens, so DataInput edits a live row, and it
		/// is removed again on Abort.
		/// </summary>
		private void SectionAddClick(object sender, EventArgs e)
		{
			UltraButton ub = sender as UltraButton;
			if (ub != null && !string.IsNullOrEmpty(ub.Tag.ToString()) && ub.Tag is FormatSection)
			{
				FormatSection section = (FormatSection)ub.Tag;
				DataRow dr = EDGEFormat.Edd.Tables[section.SectionName].NewRow();
				//add required columns
				if (EDGEFormat.Edd.Tables[section.SectionName].Columns.Contains(COLUMN_SYS_LOC_CODE))
				{
					dr[COLUMN_SYS_LOC_CODE] = _sysLocCode;
				}

				// A task code is set only when the column exists and the option requires it; if no
				// task is chosen and none is picked in the prompt, the method returns before the
				// row joins the table.
				if (EDGEFormat.Edd.Tables[section.SectionName].Columns.Contains(COLUMN_TASK_CODE)
					&& OptionsEdge.GetInstance().EddTaskCodeRequired)
				{
					Task selectedTask = Main.GetInstance().GetTaskChooser().GetTask();
					if (selectedTask == null)
					{
						var tasks = Main.GetInstance().GetTaskChooser().GetTasks();
						Format edgeFormat = EDGEFormat;
						selectedTask = TaskHelper.SelectOrCreate(ref edgeFormat, true,
							"Please select or create a task first.", true, ref tasks);
						if (selectedTask == null)
						{
							return;
						}
					}
					dr[COLUMN_TASK_CODE] = selectedTask.TaskCode;
				}

				// add default values
				foreach (DataColumn dc in dr.Table.Columns)
				{
					// Defaults fill only empty columns, so the codes set above are kept.
					if (string.IsNullOrEmpty(dr[dc].ToString()))
					{
						String defaultValue
							= EDGEFormat.Config.GetColumnDefaultValue(dr.Table.TableName, dc.ColumnName) as String;
						if (!String.IsNullOrEmpty(defaultValue))
						{
							dr[dc] = defaultValue;
						}

					}

				}
				EDGEFormat.Edd.Tables[section.SectionName].Rows.Add(dr);
				DataInput f = new DataInput(EDGEFormat, section.SectionName, dr,
					new List<string> { section.TopDepthField, section.BottomDepthField });
				// Only Abort discards the row; any other result keeps it.
				if (System.Windows.Forms.DialogResult.Abort == f.ShowDialog())
				{
					EDGEFormat.Edd.Tables[section.SectionName].Rows.Remove(dr);
				}
				// Redrawing disposes every child control, including the button that raised this
				// event.
				RefreshForm(_sections, _sysLocCode);
			}


		}
		/// <summary>
		/// Opens the clicked row for editing; Abort deletes it from its table before the redraw.
		/// </summary>
		private void LabelClick(object sender, EventArgs e)
		{
			SectionLabel lbl = sender as SectionLabel;
			if (lbl != null)
			{
				DataRow dr = lbl.Row;
				if (dr != null)
				{
					DataInput f = new DataInput(EDGEFormat, dr.Table.TableName, dr, 
						new List<string> { lbl.FormatSection.TopDepthField, lbl.FormatSection.BottomDepthField });
					if (System.Windows.Forms.DialogResult.Abort == f.ShowDialog())
					{
						dr.Table.Rows.Remove(dr);
					}
					RefreshForm(_sections, _sysLocCode);
				}
			}
		}
		/// <summary>
		/// Only shows a message; no data is changed.
		/// </summary>
		private void EndClick(object sender, EventArgs e)
		{
			MessageBox.Show(@"End depths have been added to location and drill activity");
		}

		#endregion

		#endregion

		#region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Releases designer components; child controls are disposed by the base class.
			if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
			base.Dispose(disposing);
		}
		
		#region Component Designer generated code
		
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
		   this.SuspendLayout();
		   // 
		   // DepthGridControl
		   // 
		   this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
		   this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		   this.Name = "DepthGridControl";
		   this.Size = new System.Drawing.Size(621, 502);
		   this.ResumeLayout(false);
		}
		#endregion

		#endregion
	}
}
