using System;
using NoAssociatedContacts;
using Xunit;
using Parser = DomainChanger.Parser;

namespace Tests
{
    public class DomainChangerTests
    {
        [Fact]
        public void SetRecordValueConvertsByTheExactTypeName()
        {
            Assert.Equal("a", Parser.SetRecordValue("  abc", "STRING", 3));
            Assert.Equal("  abc  ", Parser.SetRecordValue("  abc  ", "varchar", 3));
            DateTimeReturn date = Assert.IsType<DateTimeReturn>(Parser.SetRecordValue("05/03/2024", "TIMESTAMP", 0));
            Assert.True(date.IsValidDateTime);
            Assert.Equal(5m, Parser.SetRecordValue("$5", "MONEY", 0));
            Assert.Equal(7, Parser.SetRecordValue("7", "INT", 0));
            Assert.Equal(true, Parser.SetRecordValue("Y", "BOOL", 0));
            Assert.Equal("12", Parser.SetRecordValue(12, "UNKNOWN", 0));
            Assert.Null(Parser.SetRecordValue(DBNull.Value, "INT", 0));
        }

        [Fact]
        public void GetBoolValueKnowsItsWordsByLength()
        {
            foreach (string yes in new[] { "t", "1", "Y", "yes", "True" })
                Assert.True(Parser.GetBoolValue(yes), yes);
            foreach (string no in new[] { "n", "no", "YES ", "maybe", "TRUE!" })
                Assert.False(Parser.GetBoolValue(no), no);
        }

        [Fact]
        public void GetDateValueExactTakesOnlyTwoDigitDayMonthAndYear()
        {
            DateTimeReturn date = Parser.GetDateValueExact("05/03/2024");
            Assert.True(date.IsValidDateTime);
            Assert.Equal(new DateTime(2024, 3, 5), date.DateTimeValue);
            foreach (string bad in new[] { "5/03/2024", "05/03/2024 10:00", "2024-03-05" })
            {
                date = Parser.GetDateValueExact(bad);
                Assert.False(date.IsValidDateTime, bad);
                Assert.Equal(new DateTime(1980, 1, 1), date.DateTimeValue);
            }
        }

        [Fact]
        public void TextConversionsCleanCutAndFallBack()
        {
            Assert.Equal(1234.5m, Parser.GetDecimal("$1,234.50"));
            Assert.Equal(0m, Parser.GetDecimal("£5"));
            Assert.Equal("O''Brien", Parser.CleanInput(" O'Brien "));
            Assert.Equal("", Parser.CleanInput(null));
            Assert.Equal("a", Parser.GetCorrectedString("  abc", 3));
            Assert.Equal(Guid.Empty, Parser.GetGuid(""));
            Assert.Equal(Guid.Empty, Parser.GetGuid("bad"));
            Guid id = Guid.NewGuid();
            Assert.Equal(id, Parser.GetGuid(id.ToString()));
        }
    }
}
