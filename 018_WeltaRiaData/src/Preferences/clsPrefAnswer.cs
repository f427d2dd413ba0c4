namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One answer of a <see cref="clsPrefQuestion"/>; Value is its number as text, or null.
    /// </summary>
    public class clsPrefAnswer
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public bool Visible { get; set; }
        // The questions this answer filters (by name).
        public clsPrefAnswerFilter AnswerFilter { get; } = new clsPrefAnswerFilter();

        // Its name, as the preferences window shows it and stores a preference under it.
        public override string ToString() => Name;
    }
}
