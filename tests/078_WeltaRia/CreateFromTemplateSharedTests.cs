using System;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class CreateFromTemplateSharedTests
    {
        // Changing a quote's template options: a line that adjusts a template line is matched to the quote line made from
        // it, found through the option (here a sub-option) that holds the template line.
        [Fact]
        public void AnAdjustmentLineFindsTheQuoteLineMadeFromItsTemplateLine()
        {
            var quote = new clsQuotation();
            var master = new clsLineItemMaster();
            var first = new clsLineItem();
            var second = new clsLineItem();
            master.LineItems.Add(first);
            master.LineItems.Add(second);
            quote.LineItemMasters.Add(master);

            Guid templateLine = Guid.NewGuid();
            var template = new TemplateInfo();
            var option = new TemplateInfo();
            option.LineItems.Add(new TemplateLineItemInfo { TemplateLineItemID = Guid.NewGuid(), QuoteLineItemMasterID = master.LineItemMasterID, QuoteLineItemIndex = 0 });
            option.LineItems.Add(new TemplateLineItemInfo { TemplateLineItemID = templateLine, QuoteLineItemMasterID = master.LineItemMasterID, QuoteLineItemIndex = 1 });
            template.Options.Add(option);
            var adjustment = new clsLineItem { SourceLineItem = templateLine };

            Guid limID = Guid.Empty;
            int index = -1;
            clsLineItem found = CreateFromTemplateShared.FindLineToModify(adjustment, quote, template, ref limID, ref index);

            Assert.Same(second, found);
            Assert.Equal(master.LineItemMasterID, limID);
            Assert.Equal(1, index);
        }
    }
}
