/*
 * Carries a cell's value, its style and the row it belongs to between the grid and a cell
 * formatter. The overloads that take no row index use -1, and any part not supplied starts as a
 * new empty CellValue or CellStyle.
 */
using System;

namespace DorroTo.GroupGrid
{
    [Serializable]
    public class GroupGridCellFormat
    {
        public GroupGridCellFormat(CellValue CellValue, CellStyle CellStyle, int RowIndex) 
        {
            this.CurrentValue = CellValue;
            this.RowIndex = RowIndex;
            this.CurrentStyle = CellStyle;
        }


        public GroupGridCellFormat(CellValue CellValue, int RowIndex)
            : this(CellValue, new CellStyle(), RowIndex)
        { }


        public GroupGridCellFormat(CellStyle Style)
            : this(new CellValue(), Style, -1)
        { }

        public GroupGridCellFormat()
            : this(new CellValue(), new CellStyle(), -1)
        { }

        public int RowIndex { get; set; }
        public CellStyle CurrentStyle { get; set; }
        public CellValue CurrentValue { get; set; }
    }
}
