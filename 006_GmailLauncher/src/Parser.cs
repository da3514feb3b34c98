using System;
using NoAssociatedContacts;
using System.Text;
using System.Text.RegularExpressions;

namespace GmailLauncher
{
    /// <summary>
    /// Utility methods for data parsing and conversion.
    /// </summary>
    public class Parser
    {
        /// <summary>
        /// Gets the DBNull.Value if the input is null.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>DBNull.Value or the original value.</returns>
        public static object GetDBNull(object valueIn)
        {
            // DBNull.Value lets a missing value be written to a database parameter, where plain
            // null is not accepted.
            if (valueIn == null)
            {
                return DBNull.Value;
            }
            return valueIn;
        }

        /// <summary>
        /// Gets string value.
        /// </summary>
        /// <param name="valueIn">Input value.</param>
        /// <param name="defaultValue">Default value.</param>
        /// <returns>The trimmed string value, else a default value (as String) if input is null.</returns>
        public static string GetStringValue(object valueIn, string defaultValue)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return defaultValue;
            }
            else
            {
                // Unlike CleanInput, embedded line breaks and tabs are kept; only the ends are
                // trimmed.
                return valueIn.ToString().Trim();
            }
        }

        /// <summary>
        /// Converts a string to Title Case format.
        /// </summary>
        /// <param name="str">The input string.</param>
        /// <returns>The string in Title Case format.</returns>
        public static string ToTitleCase(string str)
        {
            // Lowercasing first lets fully uppercase words be recapitalised; TextInfo leaves words
            // that are all capitals untouched. This throws if str is null.
            return System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(str.ToLower());
        }

        /// <summary>
        /// Cleans the input by removing unnecessary breaklines and carriage returns.
        /// </summary>
        /// <param name="strIn">The input to be edited.</param>
        /// <returns>User edited input.</returns>
        public static string CleanInput(object strIn)
        {
            if (strIn == null)
            {
                return string.Empty;
            }
            else
            {
                // Each tab, line feed or carriage return becomes one space, so "a\r\nb" turns into
                // "a  b" with two spaces. Only the ends are trimmed afterwards.
                return Regex.Replace(strIn.ToString(), @"\t|\n|\r", " ").Trim();
            }
        }

        /// <summary>
        /// Gets double value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>0 if input is Empty or returns the double value.</returns>
        public static double GetDouble(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == string.Empty)
            {
                return 0.0;
            }
            else
            {
                try
                {
                    // This uses current-culture parsing. Whitespace-only or non-numeric text
                    // throws and is mapped to 0, so callers cannot tell a real zero from bad
                    // input.
                    return Double.Parse(valueIn.ToString());
                }
                catch
                {
                    return 0.0;
                }
            }
        }

        /// <summary>
        /// Gets decimal value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>0 if input is Empty or returns the decimal value.</returns>
        public static decimal GetDecimal(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == string.Empty)
            {
                return decimal.Zero;
            }
            else
            {
                try
                {
                    // Commas are removed before parsing, so "1,234.50" becomes 1234.50. This
                    // assumes the comma is a thousands separator; where the culture uses a decimal
                    // comma, the fraction is lost.
                    return decimal.Parse(valueIn.ToString().Replace(",", string.Empty));
                }
                catch
                {
                    return decimal.Zero;
                }
            }
        }

        /// <summary>
        /// Returns GUID without the leading and tailing brackets.
        /// </summary>
        /// <param name="guidIn">The GUID input.</param>
        /// <returns>GUID without the leading and tailing brackets.</returns>
        public static string GetStringFromGUID(Guid guidIn)
        {
            // Guid.ToString() with no format gives the hyphenated form without braces, so these
            // Replace calls leave it unchanged.
            return guidIn.ToString().Replace("{", string.Empty).Replace("}", string.Empty);
        }

        /// <summary>
        /// Gets the guid from input string.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>Empty guid if the input string is Empty or returns the GUID from input string.</returns>
        public static Guid GetGuid(string valueIn)
        {
            // A null string is not caught here. The Guid constructor throws on null, and that
            // exception is caught below, so null also yields Guid.Empty.
            if (valueIn == string.Empty)
            {
                return Guid.Empty;
            }
            else
            {
                try
                {
                    // Guid accepts several layouts, including with or without braces, hyphens or
                    // parentheses. Any other text yields Guid.Empty.
                    return new Guid(valueIn);
                }
                catch
                {
                    return Guid.Empty;
                }
            }
        }

        /// <summary>
        /// Gets the GUID.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>Empty guid or returns the GUID value.</returns>
        public static Guid GetGuid(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return Guid.Empty;
            }
            else
            {
                try
                {
                    return new Guid(valueIn.ToString());
                }
                catch
                {
                    return Guid.Empty;
                }
            }
        }

        /// <summary>
        /// Gets string value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>String.Empty or returns the string value from the input.</returns>
        public static string GetString(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return string.Empty;
            }
            else
            {
                return valueIn.ToString().Trim();
            }
        }

        /// <summary>
        /// Gets the corrected string.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <param name="charLength">The required size of the string.</param>
        /// <returns>String.Empty if the input is Empty, else the string value based on the specified length.</returns>
        public static string GetCorrectedString(object valueIn, int charLength)
        {
            string correctedString = string.Empty;

            if (valueIn != null && valueIn != DBNull.Value)
            {
                correctedString = valueIn.ToString();
            }

            // Truncation happens before trimming, so the result can be shorter than charLength.
            // For example, "  abc" with a length of 4 is cut to "  ab" and returned as "ab". A
            // charLength of zero or less disables truncation.
            if ((correctedString.Length > charLength) && (charLength > 0))
            {
                correctedString = correctedString.Substring(0, charLength);
            }

            return correctedString.Trim();
        }

        /// <summary>
        /// Converts a value according to its field data type.
        /// </summary>
        /// <param name="valueIn">The value to be parsed.</param>
        /// <param name="dataTypeIn">The field data type.</param>
        /// <param name="charLength">The maximum size of text values.</param>
        /// <returns>The converted value, or null if the input is empty.</returns>
        public static object SetRecordValue(object valueIn, string dataTypeIn, int charLength)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return null;
            }

            // These checks run before the switch and take priority over it: a name of length 11
            // always yields plain text and one of length 12 always yields a parsed date, whatever
            // its first character.
            if (dataTypeIn == null || dataTypeIn.Length == 0 || dataTypeIn.Length == 11)
            {
                return valueIn.ToString();
            }

            if (dataTypeIn.Length == 12)
            {
                // The result is a DateTimeReturn, not a DateTime, so callers must read
                // IsValidDateTime before using the value.
                return GetDateValueExact(valueIn);
            }

            int typeLength = dataTypeIn.Length;

            // Only the first character and the total length of the type name pick the conversion,
            // so two names that share both map to the same branch, and a name matching no pair
            // falls through to the plain string at the end.
            switch (dataTypeIn[0])
            {
                case 'C':
                    if (typeLength == 9)
                    {
                        return GetCorrectedString(valueIn, charLength);
                    }
                    else if (typeLength == 8)
                    {
                        return GetDecimal(valueIn);
                    }
                    break;
                case 'U':
                    if (typeLength == 9)
                    {
                        return GetCorrectedString(valueIn, charLength);
                    }
                    break;
                case 'M':
                    if (typeLength == 4)
                    {
                        // The value is passed already converted to a string; GetCorrectedString
                        // converts it again, so the result is unchanged.
                        return GetCorrectedString(valueIn.ToString(), charLength);
                    }
                    break;
                case 'D':
                    if (typeLength == 4 || typeLength == 8)
                    {
                        return GetDateValueExact(valueIn);
                    }
                    else if (typeLength == 7)
                    {
                        return GetDecimal(valueIn);
                    }
                    break;
                case 'K':
                case 'P':
                    if (typeLength == 5)
                    {
                        // The value is passed through unchanged, keeping its original runtime
                        // type.
                        return valueIn;
                    }
                    break;
                case 'N':
                    if (typeLength == 6)
                    {
                        return GetIntValue(valueIn);
                    }
                    break;
                case 'T':
                    if (typeLength == 7)
                    {
                        return GetTinyIntValue(valueIn);
                    }
                    break;
                case 'Y':
                    if (typeLength == 6)
                    {
                        return GetBoolValue(valueIn);
                    }
                    break;
            }
            // Any known first character whose length does not match its branch also ends here as
            // an untrimmed string.
            return valueIn.ToString();
        }

        /// <summary>
        /// Gets the Boolean value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>False if the input is empty or parsed value doesn't match. Else, returns the Boolean value from the input.</returns>
        public static bool GetBoolValue(object valueIn)
        {
            string correctedString = string.Empty;

            if (valueIn != null && valueIn != DBNull.Value)
            {
                // ToUpper uses the current culture, so in some cultures a lowercase "i" does not
                // become "I". Only "Y", "T", "1" and "TRUE" are recognised, in any case; "YES",
                // "NO" and "0" all give false.
                correctedString = valueIn.ToString().ToUpper();
            }
            else
            {
                return false;
            }

            switch (correctedString.Length)
            {
                case 1:
                    {
                        if ((correctedString[0] == 'Y') || (correctedString[0] == 'T') || (correctedString[0] == '1'))
                        {
                            return true;
                        }
                        break;
                    }
                case 4:
                    {
                        if (correctedString == "TRUE")
                        {
                            return true;
                        }
                        break;
                    }
            }
            return false;
        }

        /// <summary>
        /// Gets the date value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>Instance of DateTimeReturn containing valid flag and the DateTime result.</returns>
        public static DateTimeReturn GetDateValue(object valueIn)
        {
            DateTimeReturn output = new DateTimeReturn();

            output.DateTimeValue = new DateTime(1980, 01, 01);

            if (valueIn == null)
            {
                output.IsValidDateTime = false;
                return output;
            }

            if (valueIn == DBNull.Value)
            {
                output.IsValidDateTime = false;
            }
            else
            {
                try
                {
                    // Parsing follows the current culture, so the same text can give different
                    // dates, or fail, on machines with different regional settings.
                    output.DateTimeValue = DateTime.Parse(valueIn.ToString());
                    output.IsValidDateTime = true;
                }
                catch
                {
                    output.IsValidDateTime = false;
                }
            }
            return output;
        }

        /// <summary>
        /// Gets the date value using an exact format.
        /// </summary>
        /// <param name="valueIn">Input value.</param>
        /// <returns>DateTimeReturn object.</returns>
        public static DateTimeReturn GetDateValueExact(object valueIn)
        {
            DateTimeReturn output = new DateTimeReturn();

            // A fixed fallback date is always present, so DateTimeValue is never left at
            // DateTime.MinValue even when parsing fails.
            output.DateTimeValue = new DateTime(1980, 01, 01);

            if (valueIn == null)
            {
                output.IsValidDateTime = false;
                return output;
            }

            if (valueIn == DBNull.Value)
            {
                output.IsValidDateTime = false;
            }
            else
            {
                try
                {
                    // The format is day first, then month, with a 12-hour clock and an AM/PM
                    // designator, read with en-US rules whatever the current culture is.
                    // Single-digit parts are accepted, but a 24-hour time or a month-first value
                    // fails and falls back.
                    output.DateTimeValue = DateTime.ParseExact(valueIn.ToString(), "d/M/yyyy h:m:s tt", System.Globalization.CultureInfo.GetCultureInfo("en-US"));
                    output.IsValidDateTime = true;
                }
                catch
                {
                    output.IsValidDateTime = false;
                }
            }
            return output;
        }

        /// <summary>
        /// Gets the int value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>Returns 0 if input is empty or returns the int value.</returns>
        public static int GetIntValue(object valueIn)
        {
            return GetIntValue(valueIn, 0);
        }

        /// <summary>
        /// Gets the int value. If input null or empty, returns the default value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <param name="intDefaultValue">The default value.</param>
        /// <returns>The default value if the input is Empty or cannot be parsed, else the Int value.</returns>
        public static int GetIntValue(object valueIn, int intDefaultValue)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return intDefaultValue;
            }
            else
            {
                try
                {
                    // Text with a fraction, like "3.5", or a value outside the Int32 range throws
                    // and returns the default instead of rounding or clamping.
                    return int.Parse(valueIn.ToString());
                }
                catch
                {
                    return intDefaultValue;
                }
            }
        }

        /// <summary>
        /// Gets tiny Int value.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>0 if the input value is Empty, else the tiny Int value.</returns>
        public static short GetTinyIntValue(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return 0;
            }
            else
            {
                try
                {
                    // Values outside -32768 to 32767 overflow and return 0.
                    return short.Parse(valueIn.ToString());
                }
                catch
                {
                    return 0;
                }
            }
        }

        /// <summary>
        /// Converts phone string to normal string, strips phones to digits only.
        /// </summary>
        /// <param name="valueIn">The input value.</param>
        /// <returns>Normal string with only digits.</returns>
        public static string GetRawPhoneNumber(string valueIn)
        {
            StringBuilder output = new StringBuilder();
            string valueOut = valueIn ?? "";
            for (int i = 0; i < valueOut.Length; i++)
            {
                char valueIndexInsideLoop
                    = valueOut[i];

                // Char.IsDigit accepts every Unicode decimal digit, not only 0 to 9. For example,
                // "(555) 123-4567" becomes "5551234567", and a leading "+" or extension text is
                // dropped.
                if ((Char.IsDigit(valueIndexInsideLoop)))
                {
                    output.Append(valueIndexInsideLoop);
                }
            }
            return output.ToString();
        }
    }
}
