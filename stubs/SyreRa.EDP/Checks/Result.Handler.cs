// Stand-in for the data engine's result checker (SyreRa.EDP.Checks.Result): bound to a handler.
namespace SyreRa.EDP.Checks
{
	public partial class Result
	{
		private readonly EddCustomHandler _handler;

		public Result(EddCustomHandler handler)
		{
			_handler = handler;
		}
	}
}
