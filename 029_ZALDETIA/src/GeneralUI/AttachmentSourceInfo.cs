/*
 * Records where a set of quote attachments came from (all, the quote, or one line item) and gives
 * that as a localized label in ToString, optionally followed by the attachment count.
 */
using Strings = ZALDETIA.GeneralUI.GeneralUIResources.Strings;

namespace ZALDETIA.GeneralUI
{
    public class AttachmentSourceInfo
    {
        public AttachmentSourceType SourceType;
        public CommonLibrary.Quotation.clsLineItemMaster SourceLine;
        public CommonLibrary.Quotation.QuoteAttachmentList RelevantAttachments;
        public bool DisplayAttachmentCount;

        public AttachmentSourceInfo(AttachmentSourceType SourceType, CommonLibrary.Quotation.clsLineItemMaster SourceLine, CommonLibrary.Quotation.QuoteAttachmentList RelevantAttachments)
        {
            this.SourceType = SourceType;
            this.SourceLine = SourceLine;
            this.RelevantAttachments = RelevantAttachments;
            // Counts are shown by default, and callers can clear DisplayAttachmentCount afterwards
            // to get the bare label.
            this.DisplayAttachmentCount = true;
        }
        public override string ToString()
        {
            string returnValue = string.Empty;

            // A SourceType matching no case leaves the label empty, though a count may still be
            // appended to it.
            switch (SourceType)
            {
                case AttachmentSourceType.All:
                    returnValue = Strings.AttachmentSourceAll;
                    break;
                case AttachmentSourceType.Quote:
                    returnValue = Strings.AttachmentSourceQuote;
                    break;
                case AttachmentSourceType.Line:
                    // A Line source needs a non-null SourceLine, because its display number fills
                    // the format.
                    returnValue = string.Format(Strings.AttachmentSourceLine, SourceLine.NumberForDisplay.ToString());
                    break;
            }

            if (DisplayAttachmentCount && RelevantAttachments != null)
            {
                int iAttachmentCount = RelevantAttachments.Count;
                // A zero count leaves the label unchanged.
                if (iAttachmentCount > 0)
                {
                    returnValue = string.Format(Strings.AttachmentSourceCount, returnValue, iAttachmentCount.ToString());
                }
            }

            return returnValue;
        }
    }
}
