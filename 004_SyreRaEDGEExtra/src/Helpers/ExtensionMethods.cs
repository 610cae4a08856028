using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SyreRa.EDGE.Extra.Helpers
{
    public static class ExtensionMethods
    {
        /// <summary>
        /// Converts a list of Strings to their CSV form
        /// </summary>
        /// <param name="strings">List of Strings to be joined into CSV form</param>
        /// <returns>The CSV version of the strings</returns>
        public static String ToCSVString(this List<String> strings)
        {
            return ToSVString(strings, ",");
        }

        /// <summary>
        /// A null list gives an empty string. Items are not quoted or escaped, so an item that
        /// contains the separator cannot be told apart after a split.
        /// </summary>
        public static String ToSVString(this List<String> strings, String seperator)
        {
            StringBuilder stringBuilder = new StringBuilder();
            if (strings != null)
            {
                foreach (String s in strings)
                {
                    // The separator is added only once the builder already holds text, so leading
                    // empty strings emit no separator. For example, {"", "a"} gives "a", not ",a".
                    if (stringBuilder.Length > 0) { stringBuilder.Append(seperator); }
                    stringBuilder.Append(s);
                }
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Creates a List of Strings from a CSV String
        /// </summary>
        /// <param name="str">The CSV String</param>
        /// <returns>List of Strings of a CSV String</returns>
        public static List<String> CreatCSVList(this String str)
        {
            // A null string throws. An empty string gives a one-item list holding "", and empty
            // fields are kept, so "a,,b" gives three items.
            return new List<string>(str.Split(','));
        }

        /// <summary>
        /// Creates a List of Strings from a that is sperated by SomeSeperator
        /// </summary>
        /// <param name="str">The String</param>
        /// <returns>List of Strings of a String</returns>
        public static List<String> CreatSVList(this String str, char seperator, StringSplitOptions stringSplitOptions = StringSplitOptions.None)
        {
            return new List<string>(str.Split(new char[] { seperator }, stringSplitOptions));
        }
    }
}
