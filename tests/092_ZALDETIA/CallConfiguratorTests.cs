/*
 * Checks that CallConfigurator.AfterNewLineItems numbers new line items from the given base number
 * in steps of clsQuotation.LineNumberSeed, sets the given configurator class on them, and passes
 * each one, in list order, to the line-update callback.
 */
using System;
using System.Collections.Generic;
using Xunit;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class CallConfiguratorTests
    {
        [Fact]
        public void NewLinesAreNumberedFromTheFirstBaseNumberGetTheClassAndHaveTheirLinesUpdated()
        {
            var first = new clsLineItemMaster(0);
            var second = new clsLineItemMaster(0);
            var updated = new List<clsLineItemMaster>();

            // Only the base number 30, the Secondary class and the update callback matter here.
            // The other arguments are empty, false or null.
            CallConfigurator.AfterNewLineItems(new LineItemMasterList { first, second }, Guid.Empty, ConfiguratorClasses.Secondary, 30,
                false, false, false, string.Empty, false, Guid.Empty, null,
                (lim, clientID, keepPrices, keepCustomerPrices) => updated.Add(lim), lim => { }, null);

            Assert.Equal(30, first.Number);
            Assert.Equal(30 + clsQuotation.LineNumberSeed, second.Number);
            Assert.Equal(ConfiguratorClasses.Secondary, second.ConfiguratorClass);
            Assert.Equal(new[] { first, second }, updated);
        }
    }
}
