/*
 * Hook output with the same layout members as LineItemControlHoverTextParams plus DisableToolTip.
 * It carries no quote or app object. Numbers start at 0, strings at null and bools at false.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
    public class LineItemControlHoverTextResponse
    {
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
        /// <summary>
        /// The only member that LineItemControlHoverTextParams has no counterpart for.
        /// </summary>
        public bool DisableToolTip { get; set; }
    }
}
