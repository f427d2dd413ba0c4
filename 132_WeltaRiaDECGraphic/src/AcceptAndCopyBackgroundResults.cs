/*
 * Carries a clsLineItemMaster and an AWindowGroup together as two public fields.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic
{
    public class AcceptAndCopyBackgroundResults
    {
        public clsLineItemMaster NextLIM;
        public AWindowGroup NextWindowGroup;
    }
}
