// Stand-in for the host's field task (SyreRa.EDGE.Task): a task row of the EDD with its description, priority, dates
// and project; tasks sort by task code.
using System;
using System.Data;

namespace SyreRa.EDGE
{
	public partial class Task : IComparable
	{
		public Task()
		{
		}

		public Task(DataRow row, FormatInfoEQEDD formatInfo)
		{
			DataRow = row;
			FormatInfo = formatInfo;
		}

		public DataRow DataRow { get; }

		public FormatInfoEQEDD FormatInfo { get; }

		public object Description { get; set; }

		public object Priority { get; set; }

		public object StartDate { get; set; }

		public object EndDate { get; set; }

		public object Project { get; set; }

		public int CompareTo(object obj)
		{
			return string.CompareOrdinal(TaskCode, (obj as Task)?.TaskCode);
		}

		public override string ToString()
		{
			return Description == null || Description == DBNull.Value ? TaskCode : TaskCode + " - " + Description;
		}
	}
}
