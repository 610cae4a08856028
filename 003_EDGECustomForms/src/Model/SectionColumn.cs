namespace EDGE.CustomForms.Model
{
    /// <summary>
    /// One column of a data section: the EDD column (with a "(Date)" or "(Time)" suffix when only that part of a date
    /// column is shown), its caption and the default value given to new rows.
    /// </summary>
    public class SectionColumn
    {
        public string ColumnName { get; set; }

        public string DisplayName { get; set; }

        public object DefaultOverride { get; set; } = string.Empty;
    }
}
