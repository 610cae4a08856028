// Stand-in for the data engine's column error text (SyreRa.EDP.EddError): the error codes of a
// column, kept in the DataRow column error string as their names separated by "; ".
using System;
using System.Collections.Generic;

namespace SyreRa.EDP
{
	public partial class EddError
	{
		private const string SEPARATOR = "; ";
		private readonly List<EddErrors> _errors = new List<EddErrors>();

		public EddError(string columnError)
		{
			foreach (string part in (columnError ?? string.Empty).Split(new string[] { SEPARATOR.Trim() }, StringSplitOptions.RemoveEmptyEntries))
			{
				EddErrors error;
				if (Enum.TryParse(part.Trim(), out error) && !_errors.Contains(error))
				{
					_errors.Add(error);
				}
			}
		}

		public List<EddErrors> Errors
		{
			get { return _errors; }
		}

		public bool Check(EddErrors error)
		{
			return _errors.Contains(error);
		}

		public override string ToString()
		{
			return string.Join(SEPARATOR, _errors);
		}
	}
}
