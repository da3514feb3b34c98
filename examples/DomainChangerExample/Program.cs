// The library example of part 005: runs DomainChanger.Parser's conversions on the values given on
// its command line and prints the results.
//   DomainChangerExample.exe TYPE LENGTH value...   (TYPE and LENGTH are SetRecordValue's)
using System;
using DomainChanger;
using DateTimeReturn = NoAssociatedContacts.DateTimeReturn;

namespace DomainChangerExample
{
    internal static class Program
    {
        private static void Main(string[] args)
        {
            string type = args[0];
            int length = int.Parse(args[1]);
            for (int i = 2; i < args.Length; i++)
            {
                string value = args[i];
                object record = Parser.SetRecordValue(value, type, length);
                DateTimeReturn date = record as DateTimeReturn;
                Console.WriteLine("\"{0}\"", value);
                Console.WriteLine("  SetRecordValue({0}, {1}): {2}", type, length, date == null ? record : date.IsValidDateTime + " " + date.DateTimeValue.ToString("yyyy-MM-dd"));
                Console.WriteLine("  GetBoolValue: {0}", Parser.GetBoolValue(value));
                Console.WriteLine("  GetDecimal: {0}", Parser.GetDecimal(value));
                Console.WriteLine("  GetDateValueExact: {0}", Parser.GetDateValueExact(value).IsValidDateTime);
                Console.WriteLine("  CleanInput: {0}", Parser.CleanInput(value));
                Console.WriteLine("  GetGuid: {0}", Parser.GetGuid(value));
            }
        }
    }
}
