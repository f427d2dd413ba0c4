/*
 * Wraps a MarkupTypes value so that ToString returns the localized resource text for Markup,
 * Discount or Neither. Any other enum value matches no case in the switch and yields an empty
 * string.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class PricingTypeOption
    {
        public MarkupTypes MarkupType { get; set; }

        public PricingTypeOption(MarkupTypes markupType) 
        {
            MarkupType = markupType;
        }

        public override string ToString()
        {
            string sReturnValue = string.Empty;

            switch (MarkupType)
            {
                case MarkupTypes.Markup:
                    sReturnValue = CommonLibraryResources.Strings.Markup;
                    break;
                case MarkupTypes.Discount:
                    sReturnValue = CommonLibraryResources.Strings.Discount;
                    break;
                case MarkupTypes.Neither:
                    sReturnValue = CommonLibraryResources.Strings.Neither;
                    break;
                    }

            return sReturnValue;
        }
    }
}
