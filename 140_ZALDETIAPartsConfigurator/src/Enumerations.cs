namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// What types of parts there are.
    /// </summary>
    public enum PartType
    {
        /// <summary>
        /// The part is in the stock part table
        /// </summary>
        Stock = 0,
        /// <summary>
        /// The part is in the non-stock part table
        /// </summary>
        NonStock,
        /// <summary>
        /// THe part is a custom part created by the user
        /// </summary>
        Custom,
        // Members the configurator's screens name (appended).
        ProgrammingPointPart = 3
    }

    /// <summary>
    /// These are the tree node types that specify how a node in the part tree is typed and therefore how to get its parts and children.
    /// </summary>
    public enum PartTreeNodeType
    {
        /// <summary>
        /// A normal part tree node (corresponds to the PartTreeNodeType.NodeType database field).
        /// </summary>
        Normal = 0,
        /// <summary>
        /// A node that represents a single part (corresponds to the Part class and its subclasses).
        /// </summary>
        Part,
        /// <summary>
        /// A root node that represents the browsing of the tree - this can return children or parts. This is auto created.
        /// </summary>
        PartBrowserRoot,
        /// <summary>
        /// Use the CustomChildrenTypeID variable on the part tree node instance to retrieve a custom children type from the SystemVariable.CustomChildrenTypes
        /// </summary>
        Custom,
        /// <summary>
        /// A grouping node (Type = 0 in the tree table) that holds other nodes and never parts.
        /// </summary>
        Spacer
    }

    /// <summary>
    /// Full list of possible cut length price display options
    /// </summary>
    public enum CutLengthPriceDisplayOption
    {
        /// <summary>
        /// Choose this option and no cut length pricing information will be displayed.
        /// </summary>
        None = 0,
        /// <summary>
        /// Choose this option and the formula that is used to calculate the total price with cut length pricing will be displayed.
        /// </summary>
        Formula,
        /// <summary>
        /// Choose this option and the calculated cut length price based on user input and the formula will be displayed.
        /// </summary>
        Calculated,
        // Named by 128 (the parts tree form).
        Normal = Formula, Precise = Calculated,
        // Members the configurator's screens name (appended).
        AppliedFromCutLength = 3,
        SeparateFromCutLength = 4
    }

    /// <summary>
    /// Options for what types of parts to include in a search
    /// </summary>
    public enum StockItemSearchOption
    {
        /// <summary>
        /// Values are ordered from 0 to 2; code that stores or passes these as integers depends on
        /// the order, so add new members only at the end.
        /// </summary>
        Stock = 0,
        NonStock,
        Both
    }

    /// <summary>
    /// The field to order the search results by
    /// </summary>
    public enum PartSearchOrderBy
    {
        /// <summary>
        /// None leaves PartListSorter returning 0 for every non-null pair, so the result order is
        /// not defined by any field.
        /// </summary>
        None = 0,
        /// <summary>
        /// Sorts by Part.PartNumber, treating null as an empty string.
        /// </summary>
        PartNumber,
        /// <summary>
        /// Sorts by Part.Description, treating null as an empty string.
        /// </summary>
        PartDescription,
        /// <summary>
        /// Sorts by Part.PartID, in the query only (PartListSorter leaves the order as it is).
        /// </summary>
        PartID
    }

    /// <summary>
    /// How the control that uses PartConfigurator-based objects should behave.
    /// NOTE: Both normal parts and stock units can be used in the quoting system. Products can either be normal products, or stock units. For stock units, only one part can
    ///     be ordered at a time.  The PartsWizardV2 and the PartBrowser controls can both take a PartConfigurator behavior on their properties list, or from the PartNavigator.
    /// </summary>
    public enum PartConfiguratorBehaviorType
    {
        /// <summary>
        /// Normal behavior - no stock unit context available
        /// </summary>
        Parts = 0,
        /// <summary>
        /// Stock unit - stock unit context is available
        /// </summary>
        StockUnit,
        /// <summary>
        /// Tree browsing without the spacer nodes (Type = 0); the data access restricts the tree for it.
        /// </summary>
        ActionCenter,
        ElectricalComponent = ActionCenter,
        // Named by 128 (the parts tree form).
        InventorySelectionTool = 3, ProductCatalog = 4,
        // Members the configurator's screens name (appended).
        UseAdditionalCharges = 5,
        // Named by the parts configurator (099): the classic parts tree, whose configurable parts are stock unit configurations.
        Classic = 6
    }
}
