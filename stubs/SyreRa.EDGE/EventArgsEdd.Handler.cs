// Stand-in for the host's EDD event arguments (SyreRa.EDGE.EventArgsEdd): the EDD and its reference values.
using System;
using SyreRa.EDP;

namespace SyreRa.EDGE
{
	public partial class EventArgsEdd : EventArgs
	{
		public EddFormatDefinition Edd { get; set; }

		public EddPackage Rvf { get; set; }
	}
}
