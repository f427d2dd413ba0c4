using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;

namespace ZALDETIA.CommonLibrary
{
    public static class StringHelper
    {
        /// <summary>
        /// Returns True if the passed in SearchString matches the passed in PatternString with optional wildcards.
        /// Whole PatternString is Case Insensitive
        /// Wildcards are '*' for any length and '?' for a single character length
        /// </summary>
        /// <param name="SearchString">The String to test against the specified PatternString</param>
        /// <param name="PatternString">The pattern to match to test the SearchString against</param>
        public static Boolean WildcardMatch(String SearchString, String PatternString)
        {
            return WildcardMatch(SearchString, PatternString, '*', '?');
        }

        /// <summary>
        /// Returns True if the passed in SearchString matches the passed in PatternString with optional wildcards.
        /// Whole PatternString is Case Insensitive
        /// Wildcards may be specified with the two ChartType variables.
        /// </summary>
        /// <param name="SearchString">The String to test against the specified PatternString</param>
        /// <param name="PatternString">The pattern to match to test the SearchString against</param>
        /// <param name="WildcardAnyLength">The single character represtning a wildcard for any length</param>
        /// <param name="WildcardSingleCharLength">The single character represtning a wildcard for a single character length</param>
        public static Boolean WildcardMatch(String SearchString, String PatternString, Char WildcardAnyLength, Char WildcardSingleCharLength)
        {
            // Null and empty count as equal: an empty pattern matches only an empty or null search
            // string, and an empty search string matches nothing else.
            if (string.IsNullOrEmpty(PatternString)) return string.IsNullOrEmpty(SearchString);
            if (string.IsNullOrEmpty(SearchString)) return string.IsNullOrEmpty(PatternString);

            //Replace the WildCardAnyLength and WilldCardSingleCharLength as specified, since those are the vb.like expected arguments
            if (WildcardAnyLength != '*') PatternString = PatternString.Replace(WildcardAnyLength, '*');
            if (WildcardSingleCharLength != '?') PatternString = PatternString.Replace(WildcardSingleCharLength, '?');

            // The VB Like operator also gives special meaning to '#' and '[...]', so those
            // characters in a pattern are not literal; CompareMethod.Text makes the match
            // case-insensitive.
            return Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(SearchString, PatternString, Microsoft.VisualBasic.CompareMethod.Text);
        }

        /// <summary>
        /// Convert the strings containing characters which can't be pasted into certain fields
        /// </summary>
        public static List<KeyValuePair<string, string>> CharactersToReplaceInCopyPastedText()
        {
            // A new list is built on every call, so callers may change it freely; the pairs are
            // applied in the order listed.
            return new List<KeyValuePair<string, string>>()
            {
                new KeyValuePair<string, string>("½","1/2"),
                new KeyValuePair<string, string>("¼","1/4"),
                new KeyValuePair<string, string>("¾","3/4"),
                new KeyValuePair<string, string>("“","\""),
                new KeyValuePair<string, string>("”","\"")
            };
        }
    }
}
