namespace ZALDETIA.GeneralUI {
    /// <summary>
    /// NotSet is the default value, meaning no line type has been chosen.
    /// </summary>
    public enum SelectedQuoteDatLineTypes { 
        NotSet,
        LineItemMaster,
        LineItem
    }
}
