/*
 * Checks that ConvertHelper.ConvertTo parses with a comma decimal separator, uses the supplied
 * default for null and DBNull, handles nullable targets, and reports the value and the type when a
 * conversion fails. It also checks that Round rounds halves away from zero and that Truncate drops
 * extra digits.
 */
using System;
using Xunit;

namespace JalvaTec.Tests
{
    public class ConvertHelperTests
    {
        [Fact]
        public void ConvertToUsesTurkishCultureAndDefaults()
        {
            Assert.Equal(1.5m, ConvertHelper.ConvertTo<decimal>("1,5"));
            Assert.Equal(7, ConvertHelper.ConvertTo<int>(null, 7));
            // DBNull takes the default "3", which is itself converted to the int 3.
            Assert.Equal(3, ConvertHelper.ConvertTo<int>(DBNull.Value, "3"));
            Assert.Null(ConvertHelper.ConvertTo<int?>(DBNull.Value));
            Assert.Equal(5L, ConvertHelper.ConvertTo<long?>("5"));
            Assert.Equal(1.5, ConvertHelper.ConvertTo<double?>("1,5"));
        }

        [Fact]
        public void AFailedConversionSaysWhatFailed()
        {
            Exception e = Assert.Throws<Exception>(() => ConvertHelper.ConvertTo<int>("abc"));
            // The message begins with the raw value and the target type's full name.
            Assert.StartsWith("abc değeri System.Int32 tipine dönüştürülemez. Hata:", e.Message);
        }

        [Fact]
        public void RoundGoesAwayFromZeroAndTruncateCuts()
        {
            // 2.345 to two places has a trailing 5, so it becomes 2.35, and -2.345 becomes -2.35.
            Assert.Equal(2.35m, ConvertHelper.Round(2.345m, 2));
            Assert.Equal(-2.35m, ConvertHelper.Round(-2.345m, 2));
            Assert.Equal(12.34m, ConvertHelper.Truncate(12.3456m, 2));
            Assert.Equal(12m, ConvertHelper.Truncate(12m, 2));
            Assert.Null(ConvertHelper.Round(null, 2));
        }
    }
}
