/*
 * Holds the settings for up to six quote note slots and works out where each note appears from its
 * name and a visibility value. QuoteNoteConfigList creates one default entry per requested slot.
 * The internal setters let code in the same assembly fill in the name, visibility, limits and
 * security name afterwards. NoteRuntimeInformation pairs one of these settings with visibility and
 * enabled flags that its callers set.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationConfiguration
{
    public class QuoteNoteConfiguration
    {
        /// <summary>
        /// Name starts as null, so every VisibleAt property returns false until a non-empty Name is
        /// assigned. Both character limits start at -1, and the visibility starts as
        /// QuoteAndLineItem.
        /// </summary>
        public QuoteNoteConfiguration(NoteTypes NoteType)
        {
            this.NoteType = NoteType;
            Name = null;
            Visibility = QuoteNoteVisibility.QuoteAndLineItem;
            MaxCharactersForGeneralNotes = -1;
            MaxCharactersForLineItemNotes = -1;
            VisibleInTouchQuote = true;
        }

        public NoteTypes NoteType { get; private set; }
        public string Name { get; internal set; }
        internal QuoteNoteVisibility Visibility { get; set; }
        /// <summary>
        /// A note counts as visible only if it has a non-empty Name. For example, a named note with
        /// Visibility LineItem returns false here but true in VisibleAtLineItemLevel.
        /// </summary>
        public bool VisibleAtQuoteLevel
        {
            get
            {
                return ((Name != null && Name.Length > 0) && (Visibility == QuoteNoteVisibility.QuoteAndLineItem || Visibility == QuoteNoteVisibility.Quote || Visibility == QuoteNoteVisibility.QuoteAndVerificationTabs || Visibility == QuoteNoteVisibility.AllLocations));
            }
        }
        public bool VisibleAtLineItemLevel
        {
            get
            {
                return ((Name != null && Name.Length > 0) && (Visibility == QuoteNoteVisibility.QuoteAndLineItem || Visibility == QuoteNoteVisibility.LineItem || Visibility == QuoteNoteVisibility.LineItemAndVerificationTab || Visibility == QuoteNoteVisibility.AllLocations));
            }
        }
        /// <summary>
        /// QuoteAndLineItem does not count here. QuoteAndLineItemAndVerificationTabs counts only in
        /// this property and is absent from the quote and line-item checks.
        /// </summary>
        public bool VisibleAtVerificationTabLevel
        {
            get
            {
                return ((Name != null && Name.Length > 0) && (Visibility == QuoteNoteVisibility.QuoteAndVerificationTabs || Visibility == QuoteNoteVisibility.LineItemAndVerificationTab || Visibility == QuoteNoteVisibility.QuoteAndLineItemAndVerificationTabs || Visibility == QuoteNoteVisibility.AllLocations));
            }
        }
        public string EditSecurityName { get; internal set; }
        public int MaxCharactersForLineItemNotes { get; internal set; }
        public int MaxCharactersForGeneralNotes { get; internal set; }
        public bool VisibleInTouchQuote { get; internal set; }
    }

    public class QuoteNoteConfigList : List<QuoteNoteConfiguration>
    {
        /// <summary>
        /// Passing NoteCount to the base constructor only presets the capacity; the loop below adds
        /// the entries.
        /// </summary>
        public QuoteNoteConfigList(int NoteCount)
            : base(NoteCount)
        {
            NoteTypes[] eachNote = new NoteTypes[] { NoteTypes.Note1, NoteTypes.Note2, NoteTypes.Note3, NoteTypes.Note4, NoteTypes.Note5, NoteTypes.Note6 };
            // NoteCount must be between 0 and 6. Entries are created in the fixed order of
            // eachNote, so a count of 3 yields Note1, Note2 and Note3.
            // A count above 6 throws IndexOutOfRangeException.
            for (int i = 0; i < NoteCount; i++)
                this.Add(new QuoteNoteConfiguration(eachNote[i]));
        }
    }

    /// <summary>
    ///  Combines the configuration information of a note with the security access and the visibility and 
    ///  enabled information for the currently open quote.
    /// </summary>
    public class NoteRuntimeInformation
    {
        /// <summary>
        /// The constructor sets only the configuration, so IsVisible and IsEnabled stay false until
        /// a caller assigns them.
        /// </summary>
        public QuoteNoteConfiguration NoteConfiguration;
        public bool IsVisible;
        public bool IsEnabled;

        public NoteRuntimeInformation(QuoteNoteConfiguration Config)
        {
            this.NoteConfiguration = Config;
        }
    }
}
