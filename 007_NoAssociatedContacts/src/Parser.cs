using System;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace NoAssociatedContacts
{
    public class Parser
    {

        #region "Public Functions"
        /// <summary>
        /// This function will return a valid string for SQL input if the 
        /// value passed in is NULL.
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static object GetDBNull(object valueIn)
        {
            var returnvalue = System.DBNull.Value;
        
            if (valueIn != null)
            {
                //Assign it
                return valueIn;
            }
            else
            {
                return returnvalue;
            }
        }

        public static string GetStringValue(object valueIn, string defaultValue)
        {

            var returnvalue = defaultValue;
        
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return returnvalue;
            }
            else
            {
                //Assign it
                return valueIn.ToString().Trim(); 
            }
        }
        /// <summary>
        /// Format the string passed in so that the First Letter 
        /// of each word is upper case and the rest of the word is lowercase.  
        /// This also removes leading, trailing blanks
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static string ToTitleCase(string str)
        {
            // Lower-casing first is needed because TextInfo.ToTitleCase leaves all-capital words
            // unchanged; a null str throws here.
            return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(str.ToLower()); 

        }

        /// <summary>
        /// Remove Double Spaces, Leading, Trailing Blanks
        /// </summary>
        /// <param name="strIn"></param>
        /// <returns></returns>
        public static string CleanInput(object strIn)
        {
            string cleanedString = "";
            // Null input gives an empty string; DBNull is not checked here, so it goes through
            // ToString like any other object.
            if (strIn == null)
            {
                return cleanedString;
            }

            // The pattern and the replacement are loaded at run time from stored strings; the
            // result is trimmed after the replace runs.
            cleanedString = Regex.Replace(strIn.ToString(), GetLocalizedString(4742), GetLocalizedString(4776)); 
            return cleanedString.Trim(); //Remove leading, trailing blanks 

        }


        /// <summary>
        /// Parse a string value and return 0 if not successful
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static double GetDouble(object valueIn)
        {

            // Empty text is checked up front so the common blank case returns 0 without going
            // through an exception.
            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == "")
            {
                return 0.0;
            }

            try
            {
                // double.Parse also follows the current culture; any parse failure, overflow
                // included, is caught and yields 0.0.
                return double.Parse(valueIn.ToString());
            }
            catch
            {
                return 0.0;
            }

        }


        /// <summary>
        /// parse string value and return Decimal.Zero
        /// (0) if not successful. 
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static decimal GetDecimal(object valueIn)
        {

            if (valueIn == null || valueIn == DBNull.Value || valueIn.ToString() == "")
            {
                return Decimal.Zero;
            }

            try
            {
                // The stored text is stripped out before parsing; decimal.Parse then uses the
                // current culture, so group and decimal separators follow the machine settings.
                return decimal.Parse(valueIn.ToString().Replace(GetLocalizedString(4782), "")); 
            }
            catch
            {
                return Decimal.Zero;
            }
        }
        /// <summary>
        /// Create the Guid's string from the passed guid
        /// </summary>
        /// <param name="guidIn"></param>
        /// <returns></returns>
        public static string GetStringFromGUID(Guid guidIn)
        {
            // The stored texts are removed from the standard Guid text form, in that order, before
            // the string is returned.
            return guidIn.ToString().Replace(GetLocalizedString(4788), "").Replace(GetLocalizedString(4794), ""); 
        }
        /// <summary>
        /// Parse a valid string Guid or Empty
        /// and return Empty if not successful
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static Guid GetGuid(string valueIn)
        {
            // Only the exact empty string is short-cut; whitespace, a null string and malformed
            // text all reach Guid.Parse and come back as Guid.Empty through the catch.
            if (valueIn == "")
            {
                return Guid.Empty;
            }

            try
            {
                return Guid.Parse(valueIn); 
            }
            catch
            {
                return Guid.Empty;
            }
        }

        /// <summary>
        /// Parse a valid value and return Guid.Empty if not successful
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static Guid GetGuid(object valueIn)
        {

            // The object overload also covers DBNull, which the string overload cannot receive.
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return Guid.Empty;
            }

            try
            {
                return Guid.Parse(valueIn.ToString()); 
            }
            catch
            {
                return Guid.Empty;
            }
        }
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
        /// returns the string up to the specified Char length
        /// </summary>
        /// <param name="valueIn"></param>
        /// <param name="charLength"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static string GetCorrectedString(object valueIn, int charLength)
        {
            string valueReturned = null;
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return string.Empty;
            }

            valueReturned = valueIn.ToString();
            //Shorten string to max length
            if (valueReturned.Length > charLength && charLength > 0)
            {
                valueReturned = valueReturned.Substring(0, charLength); 
            }
            
            // Trimming happens after the cut, so the result can be shorter than charLength; for
            // example "ab  cd" capped at 4 gives "ab  " and then "ab".
            return valueReturned.Trim(); 
        }
        /// <summary>
        /// Parse the value based on the datatype passed in return Empty (string) or 0 (number) upon error
        /// </summary>
        /// <param name="valueIn"></param>
        /// <param name="dataTypeIn"></param>
        /// <param name="charLength"></param>
        /// <returns></returns>
        public static object SetRecordValue(object valueIn, string dataTypeIn, int charLength)
        {
            char dataTypeLetter = default;

            // SetRecordValue returns null for null and DBNull, unlike the Get helpers, which
            // return a default value instead.
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return null;
            }

            if (dataTypeIn == null)
            {
                // With no type name there is nothing to convert by, so the value is passed through
                // as text and never cut to charLength.
                return valueIn.ToString();
            }

            //First check data type against the passed in value
            int selector = dataTypeIn.Length;

            // Dispatch is by name length first, then by first letter, and only then by a full
            // string compare, so a given name is compared against at most two stored names; a name
            // that matches none falls through to ToString.
            switch (selector)
            {
                case 4:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'D':
                            // Each branch compares the whole name exactly and case-sensitively; a
                            // name with the right length and first letter but any other spelling
                            // drops to the ToString fallback below.
                            if (dataTypeIn == GetLocalizedString(4912))
                                return GetDateValueExact(valueIn);
                            break;
                        case 'M':
                            if (dataTypeIn == GetLocalizedString(4924))
                                return GetCorrectedString(valueIn.ToString(), charLength);
                            break;
                    }

                    break;
                case 5:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'E':
                            if (dataTypeIn == GetLocalizedString(4972))
                                return valueIn.ToString();
                            break;
                        case 'K':
                            // These branches return the original object unchanged, not its string
                            // form, so callers can receive any runtime type.
                            if (dataTypeIn == GetLocalizedString(4986))
                                return valueIn;
                            break;
                        case 'P':
                            if (dataTypeIn == GetLocalizedString(5000))
                                return valueIn;
                            break;
                    }

                    break;
                case 6:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'N':
                            if (dataTypeIn == GetLocalizedString(5014))
                                return GetIntValue(valueIn);
                            break;
                        case 'Y':
                            if (dataTypeIn == GetLocalizedString(5030))
                                return GetBoolValue(valueIn);
                            break;
                    }

                    break;
                case 7:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'D':
                            if (dataTypeIn == GetLocalizedString(4936))
                                return GetDecimal(valueIn);
                            break;
                        case 'T':
                            if (dataTypeIn == GetLocalizedString(4954))
                                return GetTinyIntValue(valueIn);
                            break;
                    }

                    break;
                case 8:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'C':
                            if (dataTypeIn == GetLocalizedString(4844))
                                return GetDecimal(valueIn);
                            break;
                        case 'D':
                            if (dataTypeIn == GetLocalizedString(4864))
                                return GetDateValueExact(valueIn);
                            break;
                    }

                    break;
                case 9:
                    dataTypeLetter = dataTypeIn[0];
                    switch (dataTypeLetter)
                    {
                        case 'C':
                            if (dataTypeIn == GetLocalizedString(4800))
                                return GetCorrectedString(valueIn, charLength);
                            break;
                        case 'U':
                            if (dataTypeIn == GetLocalizedString(4822))
                                return GetCorrectedString(valueIn, charLength);
                            break;
                    }

                    break;
                case 11:
                    if (dataTypeIn == GetLocalizedString(5046))
                        return valueIn.ToString();

                    break;
                case 12:
                    if (dataTypeIn == GetLocalizedString(4884))
                        return GetDateValueExact(valueIn);

                    break;
            }
            // The fallback is also used when a recognised length and first letter lead to no
            // match, because every inner break lands here.
            return valueIn.ToString();
        }
        public static bool GetBoolValue(object valueIn)
        {
            var boolString = string.Empty;

            if (valueIn == null || valueIn == DBNull.Value)
            {
                return false;
            }

            // Input is upper-cased before matching, so every letter comparison below, including
            // the stored words, is checked against the upper-case form.
            boolString = valueIn.ToString().ToUpper();

            int boolLength = boolString.Length;
            // Length picks the only candidate word, so a string such as " Y" with a leading space
            // has length 2 and is not read as 'Y'; nothing is trimmed.
            switch (boolLength)
            {
                case 1:
                    var value1 = boolString[0];

                    switch (value1)
                    {
                        case 'T':
                            return true;
                        case 'F':
                            return false;
                        case '1':
                            return true;
                        case '0':
                            return false;
                        case 'Y':
                            return true;
                        case 'N':
                            return false;
                        default:
                            break;
                    }

                    break;
                case 2:
                    if (boolString == GetLocalizedString(5086))
                    {
                        return false;
                    }

                    break;
                case 3:
                    if (boolString == GetLocalizedString(5106))
                    {
                        return true;
                    }

                    break;
                case 4:
                    if (boolString == GetLocalizedString(5094))
                    {
                        return true;
                    }

                    break;
                case 5:
                    if (boolString == GetLocalizedString(5072))
                    {
                        return false;
                    }

                    break;
            }

            // Anything unrecognised, including empty text, counts as false rather than raising an
            // error.
            return false;
        }

        /// <summary>
        /// Parse a DateTime from object and return DateTimeReturn object
        /// which has false if not a valid DateTime also.  If false then
        /// the "Jan, 1, 1980" date is returned.
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static DateTimeReturn GetDateValue(object valueIn)
        {
            DateTimeReturn dateReturn = new DateTimeReturn();

            // The 1980-01-01 placeholder is always returned alongside IsValidDateTime, so callers
            // must check the flag and not the date.
            dateReturn.DateTimeValue = new DateTime(1980, 1, 1);
            dateReturn.IsValidDateTime = false;

            if (valueIn == null)
            {
                return dateReturn;
            }

            // DBNull is handled the same way as null: the placeholder date with the flag left
            // false.
            if (valueIn != DBNull.Value)
            {
                try
                {
                    //Try to parse it
                    dateReturn.DateTimeValue = DateTime.Parse(valueIn.ToString());
                    dateReturn.IsValidDateTime = true;

                    return dateReturn;
                }
                catch
                {
                    return dateReturn;
                }
            }

            return dateReturn;
        }


        /// <summary>
        /// Parse a DateTime from object and return DateTimeReturn object
        /// which has false if not a valid DateTime also using an exact format.  
        /// If false then the "Jan, 1, 1980" date is returned.
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static DateTimeReturn GetDateValueExact(object valueIn)
        {
            DateTimeReturn dateReturn = new DateTimeReturn();

            dateReturn.DateTimeValue = new DateTime(1980, 1, 1);
            dateReturn.IsValidDateTime = false;

            if (valueIn == null)
            {
                return dateReturn;
            }

            if (valueIn != DBNull.Value)
            {
                try
                {
                    //Try to parse it exact
                    dateReturn.DateTimeValue = DateTime.ParseExact(valueIn.ToString(), GetLocalizedString(5116), CultureInfo.GetCultureInfo(GetLocalizedString(5136))); 
                    dateReturn.IsValidDateTime = true;

                    return dateReturn;
                }
                catch
                {
                    return dateReturn;
                }
            }

            return dateReturn;
        }
        /// <summary>
        /// Parse a int and return the value specified or 0 if not parseable
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static int GetIntValue(object valueIn)
        {
            return GetIntValue(valueIn, 0); 
        }
        /// <summary>
        /// Parse a int value and return the default value upon error
        /// </summary>
        /// <param name="valueIn"></param>
        /// <param name="intDefaultValue"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static int GetIntValue(object valueIn, int intDefaultValue)
        {

            if (valueIn == null || valueIn == DBNull.Value)
            {
                return intDefaultValue;
            }

            try
            {
                // int.Parse with the current culture; text with decimals such as "3.5", or values
                // outside the Int32 range, return the default.
                return int.Parse(valueIn.ToString()); 
            }
            catch
            {
                return intDefaultValue;
            }

        }
        /// <summary>
        /// Parse a value and return tinyint (short) 0 if not convertible
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        public static short GetTinyIntValue(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value)
            {
                return 0;
            }

            try
            {
                // short.Parse caps the value at the Int16 range, so 40000 returns 0 rather than a
                // clamped value.
                return short.Parse(valueIn.ToString()); 
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Gets a raw phone number from a string with all punctuation removed
        /// </summary>
        /// <param name="valueIn"></param>
        /// <returns></returns>
        public static string GetRawPhoneNumber(string valueIn)
        {
            StringBuilder stringBuild = null;

            string checkStringIn = null;

            stringBuild = new StringBuilder();

            checkStringIn = valueIn ?? "";

            // Only characters for which char.IsDigit is true are kept, so "(555) 123-4567" becomes
            // "5551234567"; a null valueIn gives "".
            for (int i = 0; i < checkStringIn.Length; i++)
            {
                var chr = checkStringIn[i]; 

                if (!char.IsDigit(chr)) 
                {
                    continue;
                }
                
                stringBuild.Append(chr); 
            }

            return stringBuild.ToString();
        }
        #endregion

        /// <summary>
        /// Every comparison string in this class comes through here, so a failed load affects all
        /// parsing that uses one.
        /// </summary>
        private static string GetLocalizedString(int id)
        {
            return (string)Cryptography.Helpers.CryptoHelper.LoadEncryptedString(id);
        }
    }
}
