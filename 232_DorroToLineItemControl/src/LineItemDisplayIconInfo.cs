/*
 * Pairs a grid position, given as a row and a column, with the line-item display column it belongs
 * to. The constructor sets all three values, and each stays publicly settable afterwards.
 */
using ZALDETIA.CommonLibrary;

namespace DorroTo.LineItemControl
{
    public class LineItemDisplayIconInfo
    {
        #region properties
        public int Row { get; set; }
        public int Column { get; set; }
        public LineItemDisplayColumns LineItemColumn { get; set; }
        #endregion

        #region constructor
        public LineItemDisplayIconInfo(int row, int column, LineItemDisplayColumns lineItemColumn)
        {
            this.Row = row;
            this.Column = column;
            this.LineItemColumn = lineItemColumn;
        }
        #endregion
    }
}
