/*
 * Builds a list with one parent quote holding one child quote, then checks that it survives two
 * round trips into a fresh list: an XML string and a byte array. After the XML load, looking up
 * the child's id yields the parent quote, with the child still under it.
 */
using System;
using ZALDETIA.IDataAccess;
using Xunit;

namespace Suite.Tests
{
    public class QuoteLimitedInfoListTests
    {
        /// <summary>
        /// Both ids come back through out parameters so the tests can look quotes up by them. Only
        /// the parent sits at the top of the list.
        /// </summary>
        static QuoteLimitedInfoList MakeQuotes(out Guid parentID, out Guid childID)
        {
            var child = new QuoteLimitedInfo { QuoteID = childID = Guid.NewGuid(), QuoteName = "Kitchen", QuoteNumber = "Q-2" };
            var parent = new QuoteLimitedInfo { QuoteID = parentID = Guid.NewGuid(), QuoteName = "House", QuoteNumber = "Q-1", ProjectID = 7 };
            parent.Children.Add(child);
            return new QuoteLimitedInfoList { parent };
        }

        [Fact]
        public void QuoteListLoadedFromItsXmlFindsParentOfChildQuote()
        {
            string xml = MakeQuotes(out Guid parentID, out Guid childID).GetSerialization();
            var loaded = new QuoteLimitedInfoList();
            loaded.LoadSerialization(xml);

            // The child's id gives back its parent rather than the child: the asserts expect the
            // parent's id, name and project, with the child at index 0.
            QuoteLimitedInfo found = loaded.GetQuote(childID);
            Assert.Equal(parentID, found.QuoteID);
            Assert.Equal("House", found.QuoteName);
            Assert.Equal(7, found.ProjectID);
            Assert.Equal("Q-2", found.Children[0].QuoteNumber);
        }

        [Fact]
        public void QuoteListSurvivesBinaryTransport()
        {
            byte[] data = MakeQuotes(out Guid parentID, out Guid childID).GetBinarySerialization();
            var loaded = new QuoteLimitedInfoList();
            loaded.LoadBinarySerialization(data);

            Assert.Equal(parentID, loaded[0].QuoteID);
            Assert.Equal("Kitchen", loaded[0].Children[0].QuoteName);
        }
    }
}
