// Stand-in for the host's machine identity (SyreRa.Registration.MachineInfo): a number derived from the machine name.
using System;

namespace SyreRa.Registration
{
	public static partial class MachineInfo
	{
		public static int ComputerId()
		{
			int id = 17;
			foreach (char c in Environment.MachineName.ToUpperInvariant())
				id = unchecked(id * 31 + c);
			return Math.Abs(id % 100000);
		}
	}
}
