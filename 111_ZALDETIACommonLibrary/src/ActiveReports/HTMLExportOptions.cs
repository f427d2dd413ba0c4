/*
 * Holds optional settings for exporting report documents to HTML. Every option is a nullable value
 * type or a string, so null stays distinct from an explicit false or from an enum's first member.
 */
namespace ZALDETIA.CommonLibrary.ActiveReports
{
    /// <summary>
    /// Custom HTML-specific options for exporting ActiveReport documents.
    /// </summary>
    public class HTMLExportOptions
    {
        /// <summary>
        /// Values are given explicitly, so the stored number for each member stays the same if
        /// members are reordered.
        /// </summary>
        public enum BookmarkStyles
        {
            None = 0,
            Html = 1,
        }

        /// <summary>
        /// Each character set has a fixed number, so inserting a member elsewhere does not shift
        /// the numbers of existing ones.
        /// </summary>
        public enum HtmlCharacterSet
        {
            Big5 = 0,
            EucJp = 1,
            HzGb2312 = 2,
            Ibm850 = 3,
            Iso2022Jp = 4,
            Iso2022Kr = 5,
            Iso8859_1 = 6,
            Iso8859_2 = 7,
            Iso8859_5 = 8,
            Iso8859_6 = 9,
            Koi8r = 10,
            Ksc5601 = 11,
            ShiftJis = 12,
            UnicodeUtf16 = 13,
            UnicodeUtf8 = 14
        }

        public enum HtmlOutputType
        {
            DynamicHtml = 0,
            LegacyHtml = 1,
        }

        /// <summary>
        /// Null here is separate from BookmarkStyles.None, which is an explicit choice with value
        /// 0.
        /// </summary>
        public BookmarkStyles? BookmarkStyle { get; set; }
        public HtmlCharacterSet? CharacterSet { get; set; }
        public bool? CreateFramesetPage { get; set; }
        public bool? IncludeHtmlHeader { get; set; }
        public bool? IncludePageMargins { get; set; }
        public bool? MultiPage { get; set; }
        public HtmlOutputType? OutputType { get; set; }
        public bool? Pagination { get; set; }
        public bool? RemoveVerticalSpace { get; set; }
        public string Title { get; set; }
        public string PageRange { get; set; }
    }
}
