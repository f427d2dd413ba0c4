/*
 * Holds the display text of each value-modification choice, and the set of choices offered for a
 * rule type given by name.
 */
namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Only string constants and one static lookup; no instance state.
    /// </summary>
    public class ValueModificationTypes
    {
        public const string SetValue = "Set the value to...";
        public const string PlusEquals = "Increase the value by...";
        public const string TimesEquals = "Multiply the value by...";
        public const string MinusEquals = "Decrease the value by...";
        public const string DivideEquals = "Divide the value by...";
        public const string ConcatenateA2B = "Suffix the value with...";
        public const string ConcatenateB2A = "Prefix the value with...";
        public const string SetQuantity = "Set the quantity to...";
        public const string PlusQuantity = "Increase the quantity by...";
        public const string MinusQuantity = "Decrease the quantity by...";
        public const string TimesQuantity = "Multiply the quantity by...";
        public const string DivideQuantity = "Divide the quantity by...";
        public const string SetItemMumber = "Set the item number to...";
        public const string RunCustAction = "Run custom action...";

        /// <summary>
        /// Returns a new array on each call. "Pricing" gets twelve entries, everything except the
        /// two concatenations. "BOM" gets seven: the five value operations plus both
        /// concatenations. Any other name, including a different letter case, gives null, so
        /// callers must check for it. In both lists Minus comes before Times, unlike the order of
        /// the constants.
        /// </summary>
        public static string[] Values(string strRuleType)
        {
            string[] Result = null;
            switch (strRuleType)
            {
                case "Pricing":
                    Result = new string[]{SetValue, 
                                          PlusEquals, MinusEquals, TimesEquals, DivideEquals, 
                                          SetQuantity, PlusQuantity, MinusQuantity, TimesQuantity, DivideQuantity,
                                          SetItemMumber, RunCustAction};
                    break;
                case "BOM":
                    Result = new string[]{SetValue, 
                                          PlusEquals, MinusEquals, TimesEquals, DivideEquals, 
                                          ConcatenateA2B, ConcatenateB2A};
                    break;
            }
            return Result;
        }

    }    
}
