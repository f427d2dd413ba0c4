/*
 * Pairs a cell's value with an image index. The parameterless constructor starts with ImageIndex
 * -1 and a null Value.
 */
namespace DorroTo.GroupGrid
{
    public class CellValue
    {
        public CellValue(int imageIndex, object cellValue)
        {
            this.ImageIndex = imageIndex;
            this.Value = cellValue;
        }

        public CellValue()
        {
            this.ImageIndex = -1;
            this.Value = null;
        }

        public int ImageIndex { get; set; }
        public object Value { get; set; }
    }
}
