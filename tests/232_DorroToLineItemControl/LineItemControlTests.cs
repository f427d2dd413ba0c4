/*
 * Checks MyUtilities.CurrencyToDouble under the en-US culture: "$1,234.50" reads as 1234.5 and
 * "T.B.D." reads as 0.
 */
using System.Globalization;
using System.Threading;
using DorroTo.LineItemControl;
using Xunit;

namespace Suite.Tests
{
    public class LineItemControlTests
    {
        [Fact]
        public void CurrencyToDoubleReadsAPriceAndTakesTbdAsZero()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            // The currency symbol and the group separator depend on the thread's culture. The
            // finally block puts the old culture back so later tests are unaffected.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            try
            {
                Assert.Equal(1234.5, MyUtilities.CurrencyToDouble("$1,234.50"));
                Assert.Equal(0, MyUtilities.CurrencyToDouble("T.B.D."));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }
    }
}
