/*
 * Custom formatter for String.Format: passed as the provider it returns itself as the
 * ICustomFormatter, and Format adds two string-only specifiers, "u" for an upper-cased first
 * letter and "U" for the whole string upper-cased. Any other specifier, or a non-string argument,
 * falls back to the argument's own IFormattable formatting or ToString.
 */
using System;

namespace ALROTRA.Util
{
    /// <summary>
    /// A string formatting utility.  This allows standard string format specifications using the
    /// "upper lower" and "first character in uppercase" extensions.
    /// </summary>
    public class DXFormat : System.IFormatProvider, ICustomFormatter
    {
        public object GetFormat(Type service)
        {
            if (service == typeof(ICustomFormatter))
                return this;
            else
                return null;
        }


        /// <summary>
        /// Example: "{0:u}" with "smith" gives "Smith", "{0:U}" gives "SMITH", and "{0:N2}" with
        /// 3.5 goes to HandleStandardFormat.
        /// </summary>
        public string Format(string format, object arg, IFormatProvider provider)
        {
            if (format == null)
                return String.Format("{0}", arg);
            if (!((format.ToUpper().Equals("U")) && (arg is string)))
                return HandleStandardFormat(format, arg, provider);
            if (format.Equals("u"))
            {
                char[] cArray = ((string)arg).ToCharArray();
                // An empty string has no first character and is returned empty.
                if (cArray.Length > 0)
                    cArray[0] = char.ToUpper(cArray[0]);
                return new string(cArray);
            }
            else if (format.Equals("U"))
                return ((string)arg).ToUpper();
            throw new ArgumentException("Invalid format", "format");
        }

        protected string HandleStandardFormat(string format, object arg,
            IFormatProvider provider)
        {
            if (arg is IFormattable)
                return ((IFormattable)arg).ToString(format, provider);
            else if (arg != null)
                return arg.ToString();
            else
                return string.Empty;
        }

    }
}
