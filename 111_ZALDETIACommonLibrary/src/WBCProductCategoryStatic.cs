/*
 * Maps product categories from the single-value WBCProductCategory enum to the
 * WBCProductCategoryFlags enum. It works either one category at a time or by combining all
 * categories of a TouchQuoteProductCategories collection into one flags value.
 */
using System;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public static class WBCProductCategoryStatic
    {
        //This Static Function converts each category of the collection from the old enum WBCProductCategory
        // and combines them into the new WBCProductCategoryFlags enum value
        public static WBCProductCategoryFlags ConvertFromNonFlagsToFlags(TouchQuoteProductCategories ProductCategories)
        {
            // An empty collection returns NotSpecified unchanged.
            WBCProductCategoryFlags Flags = WBCProductCategoryFlags.NotSpecified;
            foreach (TouchQuoteProductCategory ProductCategory in ProductCategories)
            {
                // Category is cast to the old enum before mapping, and each result is OR-ed in, so
                // duplicate categories add nothing; for example, Windows and Gutter give Windows |
                // Gutter.
                Flags |= ConvertFromNonFlagsToFlags((WBCProductCategory) ProductCategory.Category);
            }
            return Flags;
        }

        //This Static Function accepts the old enum WBCProductCategory and converts it to the new WBCProductCategoryFlags enum
        public static WBCProductCategoryFlags ConvertFromNonFlagsToFlags(WBCProductCategory Category)
        {
            // Any category without a case, including values outside the listed members, leaves
            // this at NotSpecified.
            WBCProductCategoryFlags Flags = WBCProductCategoryFlags.NotSpecified;

            // Each case maps to the flags member of the same name; PatioDoor and PatioDoors are
            // separate members in both enums and map separately.
            switch (Category)
            {
                case WBCProductCategory.Windows:
                    Flags = WBCProductCategoryFlags.Windows;
                    break;
                case WBCProductCategory.InteriorDoor:
                    Flags = WBCProductCategoryFlags.InteriorDoor;
                    break;
                case WBCProductCategory.EntryDoor:
                    Flags = WBCProductCategoryFlags.EntryDoor;
                    break;
                case WBCProductCategory.PatioDoor:
                    Flags = WBCProductCategoryFlags.PatioDoor;
                    break;
                case WBCProductCategory.Gutter:
                    Flags = WBCProductCategoryFlags.Gutter;
                    break;
                case WBCProductCategory.Roofing:
                    Flags = WBCProductCategoryFlags.Roofing;
                    break;
                case WBCProductCategory.Siding:
                    Flags = WBCProductCategoryFlags.Siding;
                    break;
                case WBCProductCategory.WindowFashions:
                    Flags = WBCProductCategoryFlags.WindowFashions;
                    break;
                case WBCProductCategory.PatioDoors:
                    Flags = WBCProductCategoryFlags.PatioDoors;
                    break;
                case WBCProductCategory.MiscItems:
                    Flags = WBCProductCategoryFlags.MiscItems;
                    break;
                case WBCProductCategory.Insulation:
                    Flags = WBCProductCategoryFlags.Insulation;
                    break;
                case WBCProductCategory.GarageDoors:
                    Flags = WBCProductCategoryFlags.GarageDoors;
                    break;
                case WBCProductCategory.Bathroom:
                    Flags = WBCProductCategoryFlags.Bathroom;
                    break;
            }

            // The result is a single named flags member, ready to be combined by the collection
            // overload above.
            return Flags;
        }
    }
}
