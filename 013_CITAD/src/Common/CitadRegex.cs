using System.Text.RegularExpressions;

namespace CITAD.Common
{
    /// <summary>
    /// Format checks of the values typed into the site's pages (amounts, codes, relation numbers).
    /// A null or empty value passes none of them.
    /// </summary>
    public static class CitadRegex
    {
        /// <summary>Digits only: 0, 1, 2 ...</summary>
        public static bool IsWholeNumber(string i_strValue)
        {
            return fcnMatch(i_strValue, @"^\d+$");
        }

        /// <summary>Digits with an optional sign.</summary>
        public static bool IsInteger(string i_strValue)
        {
            return fcnMatch(i_strValue, @"^[-+]?\d+$");
        }

        /// <summary>Digits with an optional sign and an optional fraction after a point.</summary>
        public static bool IsNumber(string i_strValue)
        {
            return fcnMatch(i_strValue, @"^[-+]?\d+(\.\d+)?$");
        }

        /// <summary>
        /// Letters and digits, also with the separators a relation-number format puts between
        /// its parts (space . _ / -).
        /// </summary>
        public static bool IsAlphaNumericEx(string i_strValue)
        {
            return fcnMatch(i_strValue, @"^[A-Za-z0-9 ._/-]+$");
        }

        private static bool fcnMatch(string i_strValue, string i_strPattern)
        {
            return !string.IsNullOrEmpty(i_strValue) && Regex.IsMatch(i_strValue, i_strPattern);
        }
    }
}
