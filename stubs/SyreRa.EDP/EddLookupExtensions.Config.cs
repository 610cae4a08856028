// Stand-in for the data engine's column lookups (SyreRa.EDP.EddLookup): the lookup's target column and included columns,
// which the lookup view is sorted on (target first).
using System.Data;
using System.Linq;

namespace SyreRa.EDP
{
	public static partial class EddLookupExtensions
	{
		extension(DataView lookup)
		{
			private string[] SortColumns => lookup.Sort.Split(',').Select(c => c.Trim().Split(' ')[0].Trim('[', ']')).Where(c => c.Length > 0).ToArray();

			/// <summary>The lookup table's column whose value the looked-up column takes.</summary>
			public string TargetColumn => lookup.SortColumns.FirstOrDefault();

			/// <summary>The further columns of the lookup table shown with the target, comma separated.</summary>
			public string IncludeColumns => string.Join(",", lookup.SortColumns.Skip(1));
		}
	}
}
