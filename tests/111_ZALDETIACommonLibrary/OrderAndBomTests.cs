/*
 * Tests that order-side library types keep their data: a multilevel BOM part list is sorted and
 * then searched by ID, a held item and a message go through their byte serialization, and an
 * install-line modification goes through its text serialization. Each test builds its own object
 * and sets only the fields it checks. It passes the object through one write and read pair, or one
 * sort and lookup, and asserts on what comes back, so the tests share no state.
 */
using System;
using Xunit;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class OrderAndBomTests
    {
        [Fact]
        public void BomPartLookupAfterSortGivesThePartAsked()
        {
            // The parts are added out of alphabetical order, so the lookups below pass only if
            // search by ID still works after the list has been reordered.
            MultilevelBomPartList parts = new MultilevelBomPartList();
            parts.Add(new MultilevelBomPart("Screen", 1));
            parts.Add(new MultilevelBomPart("Glass", 2));
            parts.Add(new MultilevelBomPart("Frame", 4));

            // The assertion below expects Frame, the alphabetically first ID, at index 0, so this
            // sort is expected to order by ID.
            parts.Sort();

            Assert.Equal("Frame", parts[0].ID);
            // The description is passed as null, and the lookup is still expected to match on the
            // ID alone.
            Assert.Equal("Screen", parts.GetPartByIDAndDescription("Screen", null).ID);
            Assert.Equal("Glass", parts.GetPartByIDAndDescription("Glass", null).ID);
        }

        [Fact]
        public void HeldItemSavedAloneLoadsBackWithItsFields()
        {
            LineItemHeldItem held = new LineItemHeldItem();
            held.HeldItemTypeID = 3;
            held.Name = "Screens";
            held.LineItemHeldItemID = 12;
            held.AppointmentID = 7;

            // The held item is serialized on its own, not inside a line item, and is read into a
            // new instance rather than back into the same one.
            byte[] data = held.GetBinarySerialization();
            LineItemHeldItem loaded = new LineItemHeldItem();
            loaded.LoadBinarySerialization(data);

            Assert.Equal("Screens", loaded.Name);
            Assert.Equal(12, loaded.LineItemHeldItemID);
            Assert.Equal(7, loaded.AppointmentID);
        }

        [Fact]
        public void MessageKeepsTheOrderToOverwriteTheLocalQuote()
        {
            Message message = new Message();
            message.MessageName = "downloadquote";
            message.MessageText = "Quote 42";
            message.OverWriteLocalQuote = true;

            Message loaded = new Message();
            // Only the flag and the text are checked here; the message name set above is not
            // asserted.
            loaded.LoadBinarySerialization(message.GetBinarySerialization());

            Assert.True(loaded.OverWriteLocalQuote);
            Assert.Equal("Quote 42", loaded.MessageText);
        }

        [Fact]
        public void InstallLineModificationKeepsItsInstallerAndEmptyQuantity()
        {
            LineItemInstallLineModification modification = new LineItemInstallLineModification();
            modification.Installer = new Installer();
            modification.Installer.Name = "Smith Installs";
            modification.Charge = 35.5m;
            modification.LineItemID = Guid.NewGuid();

            LineItemInstallLineModification loaded = new LineItemInstallLineModification();
            // Quantity is never set and must come back null rather than zero. The nested installer
            // and the decimal charge must also survive the text form.
            loaded.LoadSerialization(modification.GetSerialization());

            Assert.Equal("Smith Installs", loaded.Installer.Name);
            Assert.Equal(35.5m, loaded.Charge);
            Assert.Null(loaded.Quantity);
            Assert.Equal(modification.LineItemID, loaded.LineItemID);
        }
    }
}
