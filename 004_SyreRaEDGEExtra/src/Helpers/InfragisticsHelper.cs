/*
 * Saves the column filters of an UltraGrid's first band as one comma-separated string and applies
 * such a string back. Each saved filter becomes three fields: column, logical operator, and its
 * conditions as value|operator pairs, e.g. "Name,And,Smith|Equals|Jones|Equals". Both methods
 * swallow any exception: a failed save returns an empty string, and a failed apply stops wherever
 * it was.
 */
using System;
using System.Linq;
using System.Text;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;

using System.Windows.Forms;

namespace SyreRa.EDGE.Extra.Helpers
{
	public class InfragisticsHelper
	{
		/// <summary>
		/// Method to save the filter for grids
		/// </summary>
		public static String FiltersToString(UltraGrid ultraGrid)
		{

			StringBuilder s = new StringBuilder();
			try
			{
				if (ultraGrid.DisplayLayout.Bands.Count > 0 && ultraGrid.DisplayLayout.Bands[0].ColumnFilters != null)
				{
					bool firstHit = true;
					foreach (ColumnFilter cf in ultraGrid.DisplayLayout.Bands[0].ColumnFilters)
					{
						// Filters whose string form is empty are left out of the saved text.
						if (cf.ToString().Length > 0)
						{
							if (firstHit) { firstHit = false; }
							else { s.Append(","); }

							s.Append(cf.Column);
							s.Append("," + cf.LogicalOperator + ",");

							bool firstLoop = true;
							foreach (FilterCondition fc in cf.FilterConditions)
							{
								if (!firstLoop)
								{
									s.Append("|");
								}
								s.Append(fc.CompareValue);
								s.Append("|" + fc.ComparisionOperator);
								firstLoop = false;
							}
						}
					}
				}
			}
			catch (Exception)
			{
				s = new StringBuilder();
			}
			return s.ToString();
		}

		/// <summary>
		/// Method to apply a saved filter to grids
		/// </summary>
		public static void ApplyFiltersFromString(UltraGrid ultraGrid, String filterString)
		{

			try
			{
				if (ultraGrid.DisplayLayout.Bands.Count > 0 && ultraGrid.DisplayLayout.Bands[0].ColumnFilters != null)
				{

					string[] columInfos = filterString.Split(',');

					// Every third field, starting at index 2, holds the conditions; the column
					// name and operator sit two and one fields before it.
					for (int j = 2; j < columInfos.Length; j = j + 3)
					{
						String[] arr = columInfos[j].Split('|');

						// A field with fewer than two pipe parts has no value/operator pair and is
						// skipped.
						if (arr.Length > 1)
						{
							String filterName = columInfos[j - 2];
							String logicalOperator = columInfos[j - 1];

							foreach (ColumnFilter cf in ultraGrid.DisplayLayout.Bands[0].ColumnFilters)
							{
								if (cf.Column.ToString().Equals(filterName))
								{
									// Any text other than "And" is restored as Or.
									if (logicalOperator.Equals("And") == true)
									{
										cf.LogicalOperator = FilterLogicalOperator.And;
									}
									else
									{
										cf.LogicalOperator = FilterLogicalOperator.Or;
									}

									// Existing conditions are replaced, not merged; an odd
									// trailing part with no operator is dropped by the i loop.
									cf.FilterConditions.Clear();
									for (int i = 1; i < arr.Length; i = i + 2)
									{
										String condVal = arr[i - 1];
										String condOp = arr[i];
										FilterComparisionOperator compareOperator;
										// Unknown operator names fall back to Equals.
										if (!Enum.TryParse(condOp, out compareOperator))
										{
											compareOperator = FilterComparisionOperator.Equals;
										}
										cf.FilterConditions.Add(new FilterCondition(compareOperator, condVal));
									}

									break;
								}
							}
						}
					}
				}
			}
			catch (Exception)
			{ 
               
			}
		}
	}

}
