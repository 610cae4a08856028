using System;
using SyreRa.Common;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Model
{
    /// <summary>
    /// The user's options of one form (and format), kept in the host's user settings.
    /// </summary>
    public class FormOptions : IFormOptions
    {
        private readonly string _name;

        public FormOptions(Type formType)
            : this(formType, null)
        {
        }

        public FormOptions(Type formType, string formatName)
        {
            _name = string.IsNullOrEmpty(formatName) ? formType.FullName : formType.FullName + "." + formatName;
        }

        /// <summary>
        /// An unknown key gives an empty string.
        /// </summary>
        public string GetUserOption(string key)
        {
            return new UserOptions(_name, CurrentUser.GetCurrentUser()).GetValue(key) ?? string.Empty;
        }

        /// <summary>
        /// A null value removes the key.
        /// </summary>
        public void SetUserOption(string key, string value)
        {
            new UserOptions(_name, CurrentUser.GetCurrentUser()).SetValue(key, value);
        }
    }
}
