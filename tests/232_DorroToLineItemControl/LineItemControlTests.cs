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
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            Assert.Equal(1234.5, MyUtilities.CurrencyToDouble("$1,234.50"));
            Assert.Equal(0, MyUtilities.CurrencyToDouble("T.B.D."));
        }
    }
}
