namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Members have implicit values starting at 0, so inserting one shifts every value after it.
    /// </summary>
    public enum CurrentConfiguratorState
    {
        ProductSelectionForNewLine,
        ProductSelectionForMulledUnit,
        ProductSelectionForChange,
        DEC,
        SelectPart,
        NomenclatureSelection,
        // Members the business logic names (appended).
        NormalOperation = 6,
        ProductSelection = 7,
        // Named by the configurator's screens (132).
        ComboSelection = 8,
        NoPartsEntered = 9,
        NoSelection = 10,
        PartsEnteredOrderAdded = 11,
        PartsEnteredOrderNotPriced = 12,
        UnitSelection = 13
    }
}
