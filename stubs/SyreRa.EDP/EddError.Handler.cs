// Stand-in for the data engine's error settings (SyreRa.EDP.EddError): the status of each error code.
using System.Collections.Generic;

namespace SyreRa.EDP
{
	public partial class EddError
	{
		public enum ErrorStatus
		{
			Error,
			Warning,
			Off
		}

		public partial class ErrorCodes
		{
			public EddErrors Required = EddErrors.ColumnValueRequired;
			public EddErrors doesNotExist = EddErrors.BadDKey;
		}

		public static readonly ErrorCodes GetErrors = new ErrorCodes();

		private readonly Dictionary<EddErrors, ErrorStatus> _statuses = new Dictionary<EddErrors, ErrorStatus>();

		public EddError()
			: this((string)null)
		{
		}

		public void SetStatus(EddErrors error, ErrorStatus status)
		{
			_statuses[error] = status;
		}

		public ErrorStatus GetStatus(EddErrors error)
		{
			ErrorStatus status;
			return _statuses.TryGetValue(error, out status) ? status : ErrorStatus.Error;
		}
	}
}
