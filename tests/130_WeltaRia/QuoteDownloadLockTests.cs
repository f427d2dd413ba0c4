using System;
using System.Collections.Generic;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class QuoteDownloadLockTests
    {
        // The background download of a quote the user changed locally and has not uploaded yet: the download is skipped and
        // the quote's lock, taken to check it, is given back.
        [Fact]
        public void SkippedDownloadOfADirtyLocalQuote_ReleasesTheQuoteLock()
        {
            clsDataAccess lda = LocalDataAccessTests.CreateLocalDataAccess(out string folder);
            clsQuotation quote = new clsQuotation { QuotationID = Guid.NewGuid(), QuotationName = "Kitchen windows" };
            Assert.True(lda.AddQuote(quote));
            lda.UpdateQuoteDirtyBit(quote.QuotationID, LocalQuoteDirtyBit.UploadToServer);
            var download = new WeltaRia.DaltaRix.QuoteDownloadBusinessLogic(lda, null, new List<clsQuotation>(), lda.UserID, null, lda, Guid.NewGuid(), null);

            Assert.True(download.DownloadQuote(quote.QuotationID, out bool skipped, true, false, false, false, false, false));

            Assert.True(skipped);
            Assert.Equal(LockReason.NotLocked, lda.QuoteLocked(quote.QuotationID));
            lda.Dispose();
            Directory.Delete(folder, true);
        }
    }
}
