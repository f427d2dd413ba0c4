/*
 * Holds replacement help, info-link and marketing-text values for an answer. OverrideProperty
 * returns the overrider whenever it is non-null, so even an empty string or empty list replaces
 * the original.
 */
using System.Collections.Generic;

namespace WeltaRia
{
    public class OverriddenAnswerDisplayProperties
    {
        public string HelpImage { get; set; }
        public string HelpDescription { get; set; }
        public string InfoLinkIconURL { get; set; }
        public string InfoLinkToolTipMessage { get; set; }
        public string InfoLinkURL { get; set; }
        public List<string> MarketingText { get; set; }

        public static string OverrideProperty(string original, string overrider)
        {
            return overrider == null ? original : overrider;
        }

        
        public static List<string> OverrideProperty(List<string> original, List<string> overrider)
        {
            return overrider == null ? original : overrider;
        }
    }
}
