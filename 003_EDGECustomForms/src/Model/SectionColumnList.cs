/*
 * A list of SectionColumn adding no members of its own.
 */
using System.Collections.Generic;

namespace EDGE.CustomForms.Model
{
    public class SectionColumnList : List<SectionColumn>
    {
    }
}
