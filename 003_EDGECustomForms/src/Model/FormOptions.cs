using System;
using System.IO;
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
        /// A key the user has no value for gives the forms' default (EDGE.CustomForms.options.xml beside the assembly,
        /// kept as the user settings are), else an empty string.
        /// </summary>
        public string GetUserOption(string key)
        {
            string value = new UserOptions(_name, CurrentUser.GetCurrentUser()).GetValue(key);
            return string.IsNullOrEmpty(value) ? new UserOptions(_name, CurrentUser.GetCurrentUser(DefaultsFile)).GetValue(key) ?? string.Empty : value;
        }

        private static readonly string DefaultsFile = Path.Combine(Path.GetDirectoryName(typeof(FormOptions).Assembly.Location), "EDGE.CustomForms.options.xml");

        /// <summary>
        /// A null value removes the key.
        /// </summary>
        public void SetUserOption(string key, string value)
        {
            new UserOptions(_name, CurrentUser.GetCurrentUser()).SetValue(key, value);
        }
    }
}
