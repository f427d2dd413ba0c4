/*
 * Says whether a selection targets the whole quote or a line item.
 */
namespace ZALDETIA.GeneralUI {
    public enum SelectedQuoteLevel { 
        Quote,
        LineItem
    }
}
