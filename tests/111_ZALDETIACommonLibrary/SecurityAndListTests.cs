/*
 * Tests for merging connection strings, for the encrypting writer and reader stream pair, and for
 * finding the price with the latest effective end.
 */
using System;
using System.IO;
using System.Text;
using Xunit;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.StockUnits;

namespace Suite.Tests
{
    public class SecurityAndListTests
    {
        [Fact]
        public void SimpleMergeOfAStringEndingInSemicolonTakesTheOverride()
        {
            // Traced: the override's Server value replaces master, the other keys stay in their
            // order, and the master string's trailing semicolon is not kept in the result.
            string merged = ConnectionStringMergeUtilities.MergeConnectionStringsSimple(
                "Server=master;User ID=app;Database=prod;", "Server=local");
            Assert.Equal("Server=local;User ID=app;Database=prod", merged);
        }

        [Fact]
        public void EncryptionReaderStreamGivesBackWhatTheWriterStreamWrote()
        {
            var encryption = new Encryption("abcdefghijklmnop");
            var stored = new MemoryStream();
            // Disposing the StreamWriter flushes and closes the encrypting stream before stored is
            // read; MemoryStream.ToArray still works after the stream is closed.
            using (var writer = new StreamWriter(encryption.GetEncryptionWriterStream(stored)))
            {
                writer.Write("Quote 42 for dealer 7");
            }

            using (var reader = new StreamReader(encryption.GetEncryptionReaderStream(new MemoryStream(stored.ToArray()))))
            {
                Assert.Equal("Quote 42 for dealer 7", reader.ReadToEnd());
            }
        }

        [Fact]
        public void MaxEffectiveToKeepsTheOpenEndedPrice()
        {
            var prices = new StockUnitPriceList();
            prices.Add(new StockUnitPrice { ID = 1, EffectiveTo = new DateTime(2026, 1, 31) });
            // An EffectiveTo of MinValue counts as open-ended, so ID 2 wins over both real end
            // dates.
            prices.Add(new StockUnitPrice { ID = 2, EffectiveTo = DateTime.MinValue });
            prices.Add(new StockUnitPrice { ID = 3, EffectiveTo = new DateTime(2026, 6, 30) });
            Assert.Equal(2, prices.FindMaxEffectiveTo().ID);
        }
    }
}
