// Stand-in for the host's logging access (SyreRa.Common.log4net): hands out real log4net loggers.
using System;

namespace SyreRa.Common
{
	public static partial class log4net
	{
		public static global::log4net.ILog GetLogger(Type type)
		{
			return global::log4net.LogManager.GetLogger(type);
		}
	}
}
