using System;
using System.Collections.Generic;
using System.ExtendedTypes;

namespace DORVOVAN.Pelrifen.LOC
{
    public static class LocExtensions
    {
        public static string ToBytesRepresentationString(this int bytes) => ((long)bytes).ToBytesRepresentationString();

        /// <summary>
        /// The text shown in an error box.
        /// </summary>
        public static string ToInfo(this Exception x) => $"{x.GetType().Name}: {x.Message}\r\n{x.StackTrace}";

        /// <summary>
        /// Start offset of every match of <paramref name="value"/>; an empty value matches nothing.
        /// </summary>
        public static int[] Find(this string text, string value)
        {
            var found = new List<int>();
            if (string.IsNullOrEmpty(value)) return found.ToArray();
            for (int i = text.IndexOf(value, StringComparison.Ordinal); i >= 0; i = text.IndexOf(value, i + value.Length, StringComparison.Ordinal))
                found.Add(i);
            return found.ToArray();
        }
    }
}
