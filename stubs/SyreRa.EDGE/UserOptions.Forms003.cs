// Stand-in for the host's named user options (SyreRa.EDGE.UserOptions): values kept in the user settings under
// "<name>.<key>"; an unknown key reads as empty and a null value removes the key.
using SyreRa.Common;

namespace SyreRa.EDGE
{
	public partial class UserOptions
	{
		private readonly string _name;
		private readonly CurrentUser _user;

		public UserOptions(string name, CurrentUser user)
		{
			_name = name;
			_user = user;
		}

		public string GetValue(string key)
		{
			return _user.GetValue(_name + "." + key, string.Empty);
		}

		public string get_GetValue(string key)
		{
			return GetValue(key);
		}

		public void SetValue(string key, string value)
		{
			_user.SetValue(_name + "." + key, value);
		}
	}
}
