// Favorite: missing from the first commit; written from its callers (ImageHelpers draws its line item; 121 saves
// and loads the user's favorites). A line item a user keeps, with the size its picture is drawn at.
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class Favorite
    {
        public clsLineItemMaster LineItemMaster { get; set; }
        public int ImageWidth { get; set; }
        public int ImageHeight { get; set; }
    }
}
