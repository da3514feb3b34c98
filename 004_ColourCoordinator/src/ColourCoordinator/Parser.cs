/*
 * Converts loosely typed values, such as database fields that may be null or DBNull, into strings,
 * numbers, booleans, GUIDs and dates, returning a fallback instead of throwing. Most converters
 * first test for null and DBNull, then parse the ToString() text and catch any parse failure.
 * SetRecordValue sits on top of them: it picks a converter by a data-type name and returns null
 * for missing input. Several of its comparisons, and the CleanInput regex, use text that
 * LookupResourceText returns for a numeric id. GetDBNull works the other way, turning null into
 * DBNull.Value.
 */
using System;
using NoAssociatedContacts;

namespace ColourCoordinator
{
    public class Parser
    {
        /// <summary>
        /// Null becomes DBNull.Value. Any other value, including an existing DBNull, is returned
        /// unchanged.
        /// </summary>
        public static object GetDBNull(object valueIn) 
        {
            if (valueIn == null) 
            {
                return DBNull.Value;
            }
            
            return valueIn;
        }
        
        /// <summary>
        /// Unlike GetString, the caller chooses the fallback. Other values are trimmed, so "  ab "
        /// gives "ab".
        /// </summary>
        public static string GetStringValue(object valueIn, string defaultValue) 
        {
            if (valueIn == null || valueIn == DBNull.Value) 
            {
                return defaultValue;
            }
            
            return valueIn.ToString().Trim();
        }
           
        public static string ToTitleCase(string str) 
        {
            // Lowercasing first lets ToTitleCase change all-caps words, which it would otherwise
            // leave alone, so "JOHN SMITH" becomes "John Smith". The current culture is used, and
            // a null str throws.
            return(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(str.ToLower()));
        }    
            
        public static string CleanInput(object strIn) 
        {       
            // Replace invalid characters.
            if (strIn == null) return "";
            
            // Both the pattern and the replacement come from LookupResourceText. Trimming happens
            // after the replacement.
            return(System.Text.RegularExpressions.Regex.Replace(strIn.ToString(), LookupResourceText(2776), LookupResourceText(2810)).Trim());
        } 
           
        public static double GetDouble(object valueIn) 
        {
            if (valueIn == null || valueIn == DBNull.Value) {
                return 0;
            }
            
            // Empty text returns 0 before the try. Whitespace-only text still reaches Parse, and
            // the catch turns its failure into 0.
            if (valueIn.ToString() == "") {
                return 0;
            }

            try
            {
                // Parse uses the current culture, so "1,5" can mean different numbers on different
                // machines. Any failure, including overflow, gives 0, so a real 0 cannot be told
                // apart from bad input.
                return(Double.Parse(valueIn.ToString()));
            } 
            catch
            {
                return 0;
            }
        }
        
        public static decimal GetDecimal(object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value) {
                return 0;
            }
            
            if (valueIn.ToString() == "") {
                return 0;
            }

            try
            {
                // Only the pound sign is removed, so "£12.50" gives 12.50. Other currency symbols
                // are left in place, the parse fails, and the result is 0.
                return(Decimal.Parse(valueIn.ToString().Replace("£", "")));
            } 
            catch
            {
                return 0;
            }
        }
        
        public static string GetStringFromGUID(Guid guidIn) 
        {
            // Gives the plain hyphenated 36-character form.
            return(guidIn.ToString().Replace("{", "").Replace("}", ""));
        }
       
        public static Guid GetGuid(string valueIn) 
        {
            // A null string passes this test. Guid.Parse then throws ArgumentNullException, and
            // the catch returns Guid.Empty.
            if (valueIn == "") {
                return Guid.Empty;
            }

            try
            {
                return(Guid.Parse(valueIn));
            } 
            catch
            {
                return Guid.Empty;
            }
        }
     
        /// <summary>
        /// Null, DBNull or unparsable text all give Guid.Empty. An argument whose static type is
        /// string binds to the string overload instead.
        /// </summary>
        public static Guid GetGuid(Object valueIn) 
        {
            if (valueIn == null || valueIn == DBNull.Value) {
                return Guid.Empty;
            }

            try
            {                
                return(Guid.Parse(valueIn.ToString()));
            } 
            catch
            {
                return Guid.Empty;
            }
        }
     

        public static string GetString(Object valueIn) 
        {
            if (valueIn == null || valueIn == DBNull.Value) return (String.Empty);
            
            return(valueIn.ToString().Trim());
        }

        /// <summary>
        /// Truncation happens before trimming. With charLength 5, "  abcdef" becomes "  abc" and
        /// then "abc", which is shorter than the limit. A charLength of zero or less means no
        /// truncation.
        /// </summary>
        public static string GetCorrectedString(Object valueIn, int charLength) 
        {
            string correctedValue = "";

            if (valueIn == null) return (String.Empty);
            
            if (valueIn != DBNull.Value)
            {
                correctedValue = valueIn.ToString();
            
            }
            else
            {
                return (String.Empty);
            }
                
            if (charLength > 0) 
            {
                if (correctedValue.Length > charLength) 
                {
                    correctedValue = correctedValue.Substring(0, charLength);
                }
            
            }         
        
            return(correctedValue.Trim()); 
        }
        
        /// <summary>
        /// Null and DBNull give null, not a typed default. The type-name checks run in order and
        /// the first match wins. Unmatched names fall through to ToString().
        /// </summary>
        public static object SetRecordValue(Object valueIn, string dataTypeIn, int charLength) 
        {
            if (valueIn == null) return null;
        
            if (valueIn == DBNull.Value) return null;

            if (dataTypeIn == "DATETIME" || dataTypeIn == LookupResourceText(2918) || dataTypeIn == LookupResourceText(2946))
            {
                // Returns a DateTimeReturn rather than a DateTime. The text must match dd/MM/yyyy
                // HH:mm exactly.
                return(GetDateValueExact(valueIn));
            }

            if (dataTypeIn == LookupResourceText(2834) || dataTypeIn == LookupResourceText(2856))
            {
                return(GetCorrectedString(valueIn, charLength));
            }

            if (dataTypeIn == LookupResourceText(2958))
            {
                // Passes the ToString() text rather than the object. GetCorrectedString then
                // truncates and trims it as usual.
                return(GetCorrectedString(valueIn.ToString(), charLength));
            }

            if (dataTypeIn == LookupResourceText(2878) || dataTypeIn == LookupResourceText(2970))
            {
                return(GetDecimal(valueIn));
            }

            if (dataTypeIn == "TINYINT")
            {
                return(GetTinyIntValue(valueIn));
            }

            if (dataTypeIn == LookupResourceText(3048))
            {
                return(GetIntValue(valueIn));
            }

            if (dataTypeIn == LookupResourceText(3064))
            {
                return(GetBoolValue(valueIn));
            }

            if (dataTypeIn == LookupResourceText(3006) || dataTypeIn == LookupResourceText(3080))
            {
                return(valueIn.ToString());
            }

            if (dataTypeIn == LookupResourceText(3020) || dataTypeIn == LookupResourceText(3034))
            {
                // Returns the original object without converting it.
                return(valueIn);
            }
            
            // Do default at the end, for more selective approach
            return(valueIn.ToString());
        }    
     
        public static bool GetBoolValue(Object valueIn)
        {
            if (valueIn == null || valueIn == DBNull.Value) return false;

            // Upper-casing makes the match case-insensitive, so "yes" and "y" are true. The text
            // is not trimmed, so " 1" falls through to false.
            string t = valueIn.ToString().ToUpper();
            
            switch(t) 
            {
                case "TRUE" : 
                case "YES" :
                case "T" :
                case "Y" :
                case "1" : 
                    {    
                        return true;
                    }
                case "FALSE" :
                case "NO" : 
                case "F" :
                case "N" :
                case "0" : 
                    {        
                        return false;
                    }    
            }
            
            // Unrecognised text such as "2" also gives false, the same as an explicit "FALSE".
            return false;      
        }    
      
        public static DateTimeReturn GetDateValue(Object valueIn) 
        {
            DateTimeReturn dateTime = new DateTimeReturn();
            // 1980-01-01 is only a placeholder. Callers must check IsValidDateTime, not the date
            // itself.
            dateTime.DateTimeValue = new DateTime(1980,1,1);
            dateTime.IsValidDateTime = false;
            
            if (valueIn == null)
            {
                return dateTime;
            }
            
            if (valueIn == DBNull.Value)
            {
                return dateTime;
            }
            
            try 
            {
                // DateTime.Parse follows the current culture, so "03/04/2020" can be read as March
                // or April. GetDateValueExact fixes both the format and the culture.
                dateTime.DateTimeValue = DateTime.Parse(valueIn.ToString());
                dateTime.IsValidDateTime = true;
               
                return dateTime;
                
            } 
            catch 
            {
                return dateTime;
            }       
        }
      
        public static DateTimeReturn GetDateValueExact(Object valueIn) 
        {
            DateTimeReturn dateTime = new DateTimeReturn();
            dateTime.DateTimeValue = new DateTime(1980,1,1);
            dateTime.IsValidDateTime = false;
            
            if (valueIn == null)
            {
                return dateTime;
            }
            
            if (valueIn == DBNull.Value)
            {
                return dateTime;
            }
            
            try 
            {
                // "25/12/2020 14:30" parses. "25/12/2020" has no time part, so it fails and
                // returns the 1980 placeholder with IsValidDateTime false.
                dateTime.DateTimeValue = DateTime.ParseExact(valueIn.ToString(), "dd/MM/yyyy HH:mm", System.Globalization.CultureInfo.GetCultureInfo("en-GB"));                
                dateTime.IsValidDateTime = true;
                return dateTime;                
            } 
            catch 
            {
                return dateTime;
            }       
        }
        
        
        public static int GetIntValue(Object valueIn)
        {
            // Uses 0 as the fallback value.
            return(GetIntValue(valueIn, 0));    
        }
        
        public static int GetIntValue(Object valueIn, int intDefaultValue)
        {
            if (valueIn == null) return intDefaultValue;
        
            if (valueIn == DBNull.Value) return intDefaultValue;
            
            try
            {
                // "12.0" and "3000000000" both fail to parse and return intDefaultValue.
                return(Int32.Parse(valueIn.ToString()));
            } 
            catch
            {
                return intDefaultValue;
            }
        }
    
        public static short GetTinyIntValue(Object valueIn) 
        {
            if (valueIn == null) return 0;
        
            if (valueIn == DBNull.Value) return 0;
            
            try
            {
                // Int16 accepts -32768 to 32767, so "300" parses to 300 and is not rejected as out
                // of a byte's range.
                return(Int16.Parse(valueIn.ToString()));
            } 
            catch
            {
                return 0;
            }
        }
    
        public static string GetRawPhoneNumber(string valueIn) 
        {
            string valueInLocal = valueIn ?? "";
            System.Text.StringBuilder strRawPhoneNumber = new System.Text.StringBuilder();
            
            // A null valueIn gives "". Every non-digit, such as "+", spaces or brackets, is
            // dropped, so "+44 (0)20" gives "44020".
            for (int i = 0; i < valueInLocal.Length; i++)
            {
                // The loop visits each character in order, so the digits keep their original
                // sequence.
                char iaChar = valueInLocal[i];
                
                if (Char.IsDigit(iaChar))
                {
                    strRawPhoneNumber.Append(iaChar);
                }  
            }
            
            return(strRawPhoneNumber.ToString());            
        }

        private static string LookupResourceText(int id)
        {
            // Casts the result to string. SetRecordValue calls this for each comparison it
            // reaches, so a lookup repeats on every call.
            return (string)Q5i75LOUktdvwJ8tFm.CryptoHelper.DecryptText(id);
        }
    }
}
