/*
 * Sets up a depth-based boring log form. SetDefaultLayout stores the default layout as delimited
 * option strings: one general-info data section and three depth sections. AddCustomDepthSection
 * then puts a narrow color column in front of the lithology section before the base class handles
 * the section list. GetLithologyGeoColor fills that column by looking up each row's material in
 * the rt_material table and turning its red, green and blue values into a cell color.
 */
using SyreRa.EDGE;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDGE.CustomForms.Model;
using static EDGE.CustomForms.Controls.DepthGridControl;
using EDGE.CustomForms.Forms;
using Infragistics.Win;

namespace EDGE.CustomForms.Forms
{
    public class BoringLog : DepthForm
    {
        #region CONSTRUCTORS
        public BoringLog()
        {
            Name = "Boring Log";
        }
        #endregion

        #region PUBLIC METHODS
        public override void SetDefaultLayout(IFormOptions formOptions)
        {
            // Names the data section whose layout is read from the "DATA_SECTION_" key of the same
            // name set just below.
            formOptions.SetUserOption(DATA_SECTION, "DrillActivity_v1");

            // The value is the section name and the heading, separated by pipes, then field¬label
            // pairs. The "(Date)" and "(Time)" suffixes give one datetime column two separate
            // entries.
            formOptions.SetUserOption("DATA_SECTION_DrillActivity_v1",
                                             "DrillActivity_v1|General Info|" +
                                             "sys_loc_code¬Boring ID¬" +
                                             "drill_event¬Drill Event¬" +
                                             "drill_method¬Drilling Method¬" +
                                             "rig_desc¬Rig Desc.¬" +
                                             "bit_desc¬Bit Desc.¬" +
                                             "auger_desc¬Auger Desc.¬" +
                                             "drilling_subcontractor¬Drilling Company¬" +
                                             "driller¬Drill Operator¬" +
                                             "drill_start_date(Date)¬Drill Start Date¬" +
                                             "drill_start_date(Time)¬Drill Start Time¬" +
                                             "drill_end_date(Date)¬Drill End Date¬" +
                                             "drill_end_date(Time)¬Drill End Time");

            // The pipe-separated names here must each match a "DEPTH_SECTION_" key set below.
            formOptions.SetUserOption(DEPTH_SECTION, "drilling_parameter_geo|Lithology_field_geo|FieldSample_v1");

            // The value holds pipe-separated settings, including the table name, the top and
            // bottom depth fields and the heading, followed by the field list.
            formOptions.SetUserOption("DEPTH_SECTION_drilling_parameter_geo",
                                            "100|drilling_parameter_geo|start_depth|end_depth|Drilling Parameter|-1|" +
                                            "sys_loc_code|" +
                                            "drill_event|" +
                                            "blowcount1|" +
                                            "blowcount2|" +
                                            "blowcount3|" +
                                            "PID");

            formOptions.SetUserOption("DEPTH_SECTION_FieldSample_v1",
                                             "100|FieldSample_v1|start_depth|end_depth|Samples|-1|" +
                                             "sys_sample_code");

            // The lithology table uses Depth and End_Depth rather than start_depth and end_depth.
            // AddCustomDepthSection copies these fields into the color column.
            formOptions.SetUserOption("DEPTH_SECTION_Lithology_field_geo",
                                            "100|Lithology_field_geo|Depth|End_Depth|Lithology|-1381654|" +
                                            "material|" +
                                            "Classifications");
        }
        #endregion

        #region OVERRIDE METHODS
        internal override void AddCustomDepthSection(List<FormatSection> formatSections)
        {
            // Matching is exact and case-sensitive. If no section is named "Lithology_field_geo",
            // no color column is added.
            FormatSection lithologSection = formatSections.FirstOrDefault(x => x.SectionName.Equals("Lithology_field_geo"));

            if (lithologSection != null)
            {
                FormatSection colorSection = new FormatSection();
                // The delegate is assigned as a method group and called with the format and each
                // row. It reads only the material column.
                colorSection.OverrideColor = GetLithologyGeoColor;
                colorSection.SectionDisplayName = string.Empty;
                colorSection.SectionName = lithologSection.SectionName;
                colorSection.TopDepthField = lithologSection.TopDepthField;
                colorSection.BottomDepthField = lithologSection.BottomDepthField;
                colorSection.WidthPercent = 10;
                colorSection.ShowNewButton = false;

                // Inserting at index 0 puts the color column ahead of every configured section.
                // This happens before the base call, so the base method sees the extra section.
                formatSections.Insert(0,colorSection);
            }

           base.AddCustomDepthSection(formatSections);
        }
        #endregion

        #region PRIVATE METHODS
        private Color GetLithologyGeoColor(Format edgeFormat, DataRow row)
        {
            Color color = Color.Black;

            // All three checks must pass before any lookup. A missing column, a missing
            // rt_material table or a null material leaves the cell black.
            if (row.Table.Columns.Contains("material") &&
                edgeFormat.Rvf.Tables.Contains("rt_material") &&
                !row.IsNull("material"))
            {
                // Single quotes are doubled so the DataTable filter stays valid. For example,
                // clay's becomes clay''s. Only the first matching row is used.
                var materialRow =
                    edgeFormat.Rvf.Tables["rt_material"].Select(string.Format("{0} = '{1}'", "material_name", row["material"].ToString().Replace("'", "''"))).FirstOrDefault();

                int red = -1;
                int green = -1;
                int blue = -1;

                // TryParse runs only when all three values are non-null. Any null value or any
                // value that fails to parse leaves the color black.
                if (materialRow != null &&
                    !materialRow.IsNull("red_val") &&
                    !materialRow.IsNull("green_val") &&
                    !materialRow.IsNull("blue_val") &&
                    int.TryParse(materialRow["red_val"].ToString(), out red) &&
                    int.TryParse(materialRow["green_val"].ToString(), out green) &&
                    int.TryParse(materialRow["blue_val"].ToString(), out blue))
                {
                    // Color.FromArgb needs each value to be between 0 and 255, and it throws
                    // ArgumentException otherwise.
                    color = Color.FromArgb(red, green, blue);
                }
            }

            return color;
        } 
        #endregion
    }
}
