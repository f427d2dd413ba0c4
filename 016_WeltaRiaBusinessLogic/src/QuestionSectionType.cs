namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Enum - Question section type
    /// </summary>
    public enum QuestionSectionType
    {
        /// <summary>
        /// ProductSelection - Question/Category from Product Selection section = "S" Query Value.
        /// </summary>
        ProductSelection = 0,
        /// <summary>
        /// General - Questions/Categories from General section = "Q" Query Value.
        /// </summary>
        General = 1,
        /// <summary>
        /// Dimensions - Question/Category from Dimensions section = "D" Query Value.
        /// </summary>
        Dimensions = 2,
        /// <summary>
        /// Questions - Question/Category from Questions section  = "Q" Query Value.
        /// </summary>
        Questions = 3,
        /// <summary>
        /// Gilles -Question/Category from Grilles = "G" Query Value.
        /// </summary>
        Grilles = 4,
        /// <summary>
        /// ApplyImage - Question/Category from Apply Image = "G" Query Value.
        /// </summary>
        ApplyImage = 5,
        /// <summary>
        /// VerticalMull - Question/Category from Vertical Mull section = "V" Query Value.
        /// </summary>
        VerticalMull = 6,
        /// <summary>
        /// HorizontalMull - Question/Category from Horizontal Mull = "H" Query Value.
        /// </summary>
        HorizontalMull = 7,
        /// <summary>
        /// Wapping - Question/Caregory found in the Wrapping tab =Z" Query Value.
        /// </summary>
        Wrapping = 8,
        /// <summary>
        /// Nomenclature
        /// </summary>
        Nomenclature = 9,
        /// <summary>
        /// Category - a top-level section that groups others (059's StepsContainAllVisibleUnlockedQuestions reports under its name).
        /// </summary>
        Category = 10,
        // Named by the configurator's screens (132).
        Additional = 11,
        AttributeGroup = 12,
        Frame = 13,
        Manufacturing = 14,
        NewThing = 15,
        Other = 16,
        Product = 17,
        Style = 18
    };
}
