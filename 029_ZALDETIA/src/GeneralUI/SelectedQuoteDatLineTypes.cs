/*
 * Names the kinds of quote line a selection refers to.
 */
namespace ZALDETIA.GeneralUI {
    public enum SelectedQuoteDatLineTypes { 
        NotSet,
        LineItemMaster,
        LineItem,
        // Named by 009 (FormLISelect).
        SOURCELINE, CUSTOMLINE
    }
}
