using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.ICustomLineData
{
    public delegate void OnQuoteSetDirtyHandler();

    /// <summary>
    /// The dealer's custom line item data plug-in: the quote screen creates it from the configured
    /// CustomLineItemControlAssembly / CustomLineItemControlClass, hands it the quote, lets it enable
    /// its own buttons on the line item tool strip and passes it the clicks on them.
    /// </summary>
    public interface ICustomLineData
    {
        event OnQuoteSetDirtyHandler QuoteSetDirty;
        clsQuotation Quote { set; }
        void EnableDisableButtons(Guid lineItemID, ToolStrip toolStrip);
        void ButtonClicked(Guid lineItemID, ToolStrip toolStrip, ToolStripItemClickedEventArgs e);
    }
}
