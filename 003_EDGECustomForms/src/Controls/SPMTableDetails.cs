using System.Collections.Generic;
using SyreRa.EDGE.Data;

namespace EDGE.CustomForms.Controls
{
    /// <summary>
    /// How a table section links its rows to planned (SPM) rows: the activity table, the SPM link table and the column
    /// mapping.
    /// </summary>
    public class SPMTableDetails
    {
        public string TableSpmActivityType { get; set; }

        public DataTableProxyMulti.SpmTables SPMLinkTable { get; set; }

        public List<DataTableProxyMulti.Mapping> SPMMapping { get; set; }
    }
}
