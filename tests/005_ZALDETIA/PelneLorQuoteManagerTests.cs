using System;
using Moq;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.PelneLor;

namespace Suite.Tests
{
    // The quote manager the quote operations load and save through (SimpleQuoteOperations makes it on the data access).
    public class PelneLorQuoteManagerTests
    {
        // A refused lock is reported by who holds it, as the data access names the reasons today; no quote comes back.
        [Fact]
        public void Load_WithTheLockRefused_ReportsTheHolder()
        {
            Guid id = Guid.NewGuid(), user = Guid.NewGuid();
            var data = new Mock<IDataAccess>();
            data.Setup(d => d.UserID).Returns(user);
            data.Setup(d => d.LockQuoteOrContinueLock(id, user)).Returns(false);
            var manager = new QuoteManager(data.Object);
            var locking = new LineLoadingOptions { CheckLocking = true };
            bool fileNotFound = false;
            clsQuotation quote;

            data.Setup(d => d.QuoteLocked(id)).Returns(LockReason.LockedByCurrentUser);
            Assert.Equal(QuoteManager.LoadQuoteStatus.LockedByThisUser, manager.Load(id, out quote, locking, ref fileNotFound));
            Assert.Null(quote);
            data.Setup(d => d.QuoteLocked(id)).Returns(LockReason.LockedInDatabaseAndForProcessing);
            Assert.Equal(QuoteManager.LoadQuoteStatus.LockedForProcessing, manager.Load(id, out quote, locking, ref fileNotFound));
            data.Setup(d => d.QuoteLocked(id)).Returns(LockReason.LockedByAnotherUser);
            Assert.Equal(QuoteManager.LoadQuoteStatus.LockedByAnotherUser, manager.Load(id, out quote, locking, ref fileNotFound));
            data.Verify(d => d.LoadQuote(It.IsAny<Guid>()), Times.Never());
        }

        // An output error that forces a reset sends a sold order back to an open quote (None); the errors are cleared either way.
        [Fact]
        public void HandleOutputErrorsAfterSave_ResetsOnlyASoldOrder_AndClearsTheErrors()
        {
            var data = new Mock<IDataAccess>();
            data.Setup(d => d.OutputErrors).Returns(new OutputErrorList { new OutputError() });
            var sold = new clsQuotation { QuotationID = Guid.NewGuid(), Status = QuoteStatus.Ordered };
            var open = new clsQuotation { QuotationID = Guid.NewGuid(), Status = QuoteStatus.None };

            QuoteManager.HandleOutputErrorsAfterSave(sold, data.Object, true);
            QuoteManager.HandleOutputErrorsAfterSave(open, data.Object, true);

            data.Verify(d => d.UpdateQuoteStatus(sold.QuotationID, QuoteStatus.None), Times.Once());
            data.Verify(d => d.UpdateQuoteStatus(open.QuotationID, It.IsAny<QuoteStatus>()), Times.Never());
            data.Verify(d => d.ClearOutputErrors(), Times.Exactly(2));
        }

        // A manufacturer's group added through a data access that is not the remote SQL one is written nowhere, and the add
        // reports it unsaved.
        [Fact]
        public void ManufacturerAdd_ThroughADataAccessThatIsNotRemoteSql_ReportsNotSaved()
        {
            var group = new clsLineItemMaster();
            group.AddLineItem(new clsLineItem());

            Assert.False(new LineItemMasterManager(new Mock<IDataAccess>().Object).Add(Guid.NewGuid(), group, true, default));
        }
    }
}
