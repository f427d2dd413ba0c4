/*
 * Quote-based parameters for a line-item hover-text hook. They carry the text, grid placement,
 * display types, alignment and tooltip for one cell. The constructor passes the quote and app
 * object to the base and also copies them into oQuote and oAppObject. These copies are separate
 * properties, so reassigning one does not change the other. The layout members match those of
 * LineItemControlHoverTextResponse.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LineItemControlHoverTextParams : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Holds the same reference as Quote right after construction.
        /// </summary>
        public clsQuotation oQuote { get; set; }

        /// <summary>
        /// Holds the same reference as AppObject right after construction.
        /// </summary>
        public clsApplicationObject oAppObject { get; set; }
        public LineItemControlHoverTextParams(clsApplicationObject appObject, clsQuotation quote)
                : base(appObject, quote)
        {
            this.oQuote = quote;
            this.oAppObject = appObject;
        }

        public string Text { get; set; }
        public int Row { get; set; }
        public int Column { get; set; }
        public int RowSpan { get; set; }
        public int ColumnSpan { get; set; }
        public LineItemDisplayColumns Type { get; set; }
        public LineItemDisplayPriceTypes PriceType { get; set; }
        public bool CreateNewBorder { get; set; }
        public LineItemDisplayGridTypes GridType { get; set; }
        public WPFTextAlignment TAlignment { get; set; }
        public bool RemoveLineFeeds { get; set; }
        public string ToolTip { get; set; }
        public int GridRowNumber { get; set; }
        public AdditionalDisplayRows NonColumnStyleType { get; set; }
    }
}
