namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The label a window, windowset or mull is shown by in the question and answer display (its own
    /// visual indicator, or a numbered default such as "Unit 1" when it has none). IsDefault tells a
    /// generated label from one the unit carries itself.
    /// </summary>
    public class VisualIndicator
    {
        public VisualIndicator(string Indicator) : this(Indicator, false)
        {
        }

        public VisualIndicator(string Indicator, bool IsDefault)
        {
            this.Indicator = Indicator;
            this.IsDefault = IsDefault;
        }

        /// <summary>The text shown for the unit.</summary>
        public string Indicator { get; private set; }

        /// <summary>True when the unit has no indicator of its own and Indicator was generated.</summary>
        public bool IsDefault { get; private set; }

        public override string ToString()
        {
            return Indicator;
        }
    }
}
