/*
 * Builds a SolvaLin from a description and a source, and checks that the source is kept and the
 * message ends with the description.
 */
using Xunit;
using ZALDETIA.Exception;

namespace Suite.Tests
{
    public class SolvaLinTests
    {
        [Fact]
        public void SolvaLinCarriesItsDescriptionAndSourceIntoTheMessage()
        {
            var e = new SolvaLin("Quote not found", "clsQuote.Load");
            Assert.Equal("clsQuote.Load", e.ErrorSource);
            Assert.EndsWith("Quote not found", e.Message);
        }
    }
}
