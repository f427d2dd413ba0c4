using System;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Fixed IDs of library objects the configurator screens recognise, given like the business
    /// logic's own fixed question IDs.
    /// </summary>
    internal static class Identifiers
    {
        /// <summary>The library's common information question group (it holds the unit's comment question). No file of
        /// the checkout gives its ID: this Guid is a placeholder, which matches no library's group until it is set to it.</summary>
        public static readonly Guid QuestionGroupCommonInfoID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9280");
    }
}
