using System;
using System.IO;
using System.Linq;

namespace SyreRa.EDGE.Extra.Helpers
{
    public static class FileHelpers
    {
        /// <summary>
        /// Replaces every character that is not allowed in a file name with the given character.
        /// </summary>
        public static string SafeFileString(string name, char replacement)
        {
            char[] invalid = Path.GetInvalidFileNameChars().Union(new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }).ToArray();
            return new string((name ?? string.Empty).Select(c => invalid.Contains(c) ? replacement : c).ToArray());
        }
    }
}
