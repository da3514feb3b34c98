/*
 * Converts loosely typed values, which may be null or DBNull, into strings, numbers, booleans,
 * Guids and dates, and maps null back to DBNull for the opposite direction. The parsing helpers
 * catch parse failures and return a fixed fallback (0, false, an empty Guid, or 1 January 1980
 * flagged invalid) rather than throw. SetRecordValue is the shared entry point: it picks a helper
 * by an upper-case type name and passes along a length limit for string types. No state is shared,
 * so the methods can be called in any order.
 */
using System;
using NoAssociatedContacts;
using System.Globalization;

namespace DomainChanger
{
    public class Parser
    {
        /// <summary>
        /// Only null is replaced; other values, empty strings included, come back as they are.
        /// </summary>
        public static object GetDBNull(object valueIn)
        {
            if (valueIn == null)
            {
                return System.DBNull.Value;
            }
            return valueIn;
        }

        /// <summary>
        /// The default is returned untrimmed, while real values are trimmed.
        /// </summary>
        public static string GetStringValue(object valueIn, string defaultValue)
        {
            if (valueIn == null || valueIn is DBNull)
            {
                return defaultValue;
            }
            return valueIn.ToString().Trim(); // return the value as trimmed
        }

        /// <summary>
        /// Uses the current culture's casing rules, so "HELLO WORLD" becomes "hello world" and then
        /// "Hello World".
        /// </summary>
        public static string ToTitleCase(string str)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.CurrentCulture;
            System.Globalization.TextInfo ti = ci.TextInfo;

            // .Net leaves words in capitals unchanged,
            // so we have to make it all lower case before the title case
            return ti.ToTitleCase(str.ToLower());
        }

        /// <summary>
        /// Doubles each single quote after trimming, so " O'Neil " becomes "O''Neil"; null gives an
        /// empty string.
        /// </summary>
        public static string CleanInput(object strIn)
        {
            // For sql inputs
            if (strIn == null)
            {
                return "";
            }
            return System.Text.RegularExpressions.Regex.Replace(strIn.ToString().Trim(), @"'", "''");
        }

        /// <summary>
        /// double.Parse uses the current culture's number format, and any failure, such as "abc" or
        /// an out-of-range value, gives 0.
        /// </summary>
        public static double GetDouble(object valueIn)
        {
            // Try to return a double
            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == "")
            {
                // Return a standard value
                return 0;
            }
            try
            {
                return double.Parse(valueIn.ToString());
            }
            catch (Exception ex)
            {
                // Return a standard value
                return 0;
            }
        }

        /// <summary>
        /// Only "$" is removed before parsing, so "$12.50" gives 12.50; other symbols or text make
        /// the parse fail and 0 is returned.
        /// </summary>
        public static decimal GetDecimal(object valueIn)
        {
            // Try to return a decimal
            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == "")
            {
                // Return a standard value
                return 0;
            }
            try
            {
                return decimal.Parse(valueIn.ToString().Replace("$", ""));
            }
            catch (Exception ex)
            {
                // Return a standard value
                return 0;
            }
        }

        /// <summary>
        /// Returns the hyphenated form with any braces removed.
        /// </summary>
        public static string GetStringFromGUID(Guid guidIn)
        {
            return guidIn.ToString().Replace("{", "").Replace("}", "");
        }

        /// <summary>
        /// A null string is not caught by the empty check, but the parse fails and is caught, so it
        /// also gives the all-zero Guid.
        /// </summary>
        public static Guid GetGuid(string valueIn)
        {
            // Try to return a guid
            if (valueIn == "")
            {
                // Return a standard value
                return new Guid();
            }
            try
            {
                return Guid.Parse(valueIn);
            }
            catch (Exception ex)
            {
                // Return a standard value
                return new Guid();
            }
        }

        /// <summary>
        /// Any input whose text is not a valid Guid gives the all-zero Guid, so callers cannot tell
        /// a failed parse from a real empty Guid.
        /// </summary>
        public static Guid GetGuid(object valueIn)
        {
            // Try to return a guid
            if (valueIn == null || valueIn == DBNull.Value)
            {
                // Return a standard value
                return new Guid();
            }
            try
            {
                return Guid.Parse(valueIn.ToString());
            }
            catch (Exception ex)
            {
                // Return a standard value
                return new Guid();
            }
        }

        public static string GetString(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return string.Empty;
            }
            return valueIn.ToString().Trim();
        }

        /// <summary>
        /// Truncation happens before trimming, so the result can be shorter than charLength: "
        /// abcdef" with 5 becomes "  abc" and then "abc". A charLength of zero or less means no
        /// limit.
        /// </summary>
        public static string GetCorrectedString(object valueIn, int charLength)
        {
            string strValue = string.Empty;
            if ((valueIn == null) || (valueIn == DBNull.Value))
            {
                return string.Empty;
            }
            strValue = valueIn.ToString();

            // Check stringValue is less than charLength
            if (charLength > 0)
            {
                if (strValue.Length > charLength)
                {
                    strValue = strValue.Substring(0, charLength);
                }
            }
            return strValue.Trim();
        }

        /// <summary>
        /// Null or DBNull gives null, not DBNull. Type names must match exactly in upper case, and
        /// unknown names fall back to the value's text. The date types return a DateTimeReturn
        /// object rather than a DateTime, and parse failures give the helpers' fallbacks.
        /// </summary>
        public static object SetRecordValue(object valueIn, string dataTypeIn, int charLength)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return null;
            }

            switch (dataTypeIn)
            {
                case "STRING":
                    return GetCorrectedString(valueIn.ToString(), charLength);
                case "CHAR":
                case "VARCHAR":
                    return GetCorrectedString(valueIn, charLength);
                case "TEXT":
                case "NTEXT":
                    return valueIn.ToString();
                case "OBJECT":
                    return valueIn;
                case "BINARY":
                    return valueIn;
                case "DECIMAL":
                    return GetDecimal(valueIn);
                case "MONEY":
                    return GetDecimal(valueIn);
                case "DATE":
                case "DATETIME":
                case "TIMESTAMP":
                    return GetDateValueExact(valueIn);
                case "INT":
                    return GetIntValue(valueIn);
                case "TINYINT":
                    return GetTinyIntValue(valueIn);
                case "BOOL":
                    return GetBoolValue(valueIn);
                default:
                    return valueIn.ToString();
            }
        }

        public static bool GetBoolValue(object valueIn)
        {
            // Check if the required value is null or DBNull
            if (valueIn == null || valueIn == DBNull.Value)
            {
                // Return a standard value
                return false;
            }
            // Upper-casing makes the checks case-insensitive, so "yes" and "True" both count as
            // true.
            string strIn = valueIn.ToString().ToUpper();

            int strLen = strIn.Length;

            // The length picks the case: a single character is true only for T, 1 or Y; three
            // letters only for "YES"; four only for "TRUE". Every other input, such as "ON" or
            // "2", falls through to false.
            switch (strLen)
            {
                case 1:
                    switch (strIn.Substring(0, 1))
                    {
                        case "T":
                        case "1":
                        case "Y":
                            return true;
                        case "F":
                        case "0":
                        case "N":
                            return false;
                    }
                    break;
                case 2:
                    return false;

                case 3:
                    if (strIn == "YES")
                    {
                        return true;
                    }
                    return false;

                case 4:
                    if (strIn == "TRUE")
                    {
                        return true;
                    }
                    return false;

                case 5:
                    return false;
            }
            return false;
        }

        /// <summary>
        /// The result starts as 1 January 1980 with IsValidDateTime false, so callers must check
        /// the flag rather than the date. Parsing follows the current culture's date format.
        /// </summary>
        public static DateTimeReturn GetDateValue(object valueIn)
        {
            DateTimeReturn dt = new DateTimeReturn();
            // Start with a standard value
            dt.DateTimeValue = new DateTime(1980, 01, 01);
            dt.IsValidDateTime = false;
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return dt;
            }

            try
            {
                dt.DateTimeValue = DateTime.Parse(valueIn.ToString());
                dt.IsValidDateTime = true;
                return dt;
            }
            catch (Exception ex)
            {
                return dt;
            }
        }

        /// <summary>
        /// The text must match "dd/MM/yyyy" exactly under Australian culture: "05/03/2020" is 5
        /// March, while "5/03/2020" or text with a time part fails and keeps the invalid 1980
        /// default.
        /// </summary>
        public static DateTimeReturn GetDateValueExact(object valueIn)
        {
            // This method expects a string in the parameters 
            // of dd/mm/yyyy
            DateTimeReturn dt = new DateTimeReturn();
            // Start with a standard value
            dt.DateTimeValue = new DateTime(1980, 01, 01);
            dt.IsValidDateTime = false;
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return dt;
            }

            try
            {
                dt.DateTimeValue = DateTime.ParseExact(
                    valueIn.ToString(),
                    "dd/MM/yyyy",
                    System.Globalization.CultureInfo.GetCultureInfo("en-AU"));
                dt.IsValidDateTime = true;
                return dt;
            }
            catch (Exception ex)
            {
                return dt;
            }
        }

        public static int GetIntValue(object valueIn)
        {
            return GetIntValue(valueIn, 0);
        }

        /// <summary>
        /// The text must be a whole number in int range, so "12.5" or "9999999999" gives
        /// intDefaultValue.
        /// </summary>
        public static int GetIntValue(object valueIn, int intDefaultValue)
        {
            // This method expects and int value
            if ((valueIn == null) || (valueIn == DBNull.Value))
            {
                // Return a standard value
                return intDefaultValue;
            }

            try
            {
                return int.Parse(valueIn.ToString());
            }
            catch (Exception ex)
            {
                return intDefaultValue;
            }
        }

        /// <summary>
        /// Parses into a short, so any whole number from -32768 to 32767 is accepted; anything else
        /// gives 0.
        /// </summary>
        public static short GetTinyIntValue(object valueIn)
        {
            // This method expects and tinyINT value
            if ((valueIn == null) || (valueIn == DBNull.Value))
            {
                // Return a standard value
                return 0;
            }

            try
            {
                return short.Parse(valueIn.ToString());
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        /// <summary>
        /// Keeps every character that char.IsDigit accepts, in order, so "(02) 1234-5678" becomes
        /// "0212345678"; null gives an empty string.
        /// </summary>
        public static string GetRawPhoneNumber(string valueIn)
        {
            // valueIn can come in as anything and should only output the digits of
            // a phoneNumber
            System.Text.StringBuilder outStr = new System.Text.StringBuilder();
            var strValueInput = valueIn ?? "";
            var strValueIndex = 0;
            while (strValueIndex < strValueInput.Length)
            {
                var itemValue = strValueInput[strValueIndex];
                if (char.IsDigit(itemValue) == true)
                {
                    outStr.Append(itemValue);
                }
                strValueIndex++;
            }
            return outStr.ToString();
        }
    }
}
