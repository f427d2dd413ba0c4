namespace ZALDETIA.CommonLibrary.CentralizedProductFiltering
{
    public enum CentralizedProductFilterRulesSearchType
    {
        Clients,
        ClientGrouping
    }

    /// <summary>
    /// Determines what the CPF will do for filtering product items in PK
    /// </summary>
    public enum CentralizedProductFilteringActions
    {
        none,
        hide,
        show,
    }
}
