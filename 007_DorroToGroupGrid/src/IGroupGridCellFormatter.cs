namespace DorroTo.GroupGrid
{
    public enum CellImageDisplayStyle
    {
        Text, Image, ImageAndText,
        // The names the view library's grid adapters (075) use: no image, the image in place of the text, over it.
        None = Text, Full = Image, Replacement = Image, Overlay = ImageAndText
    }

    /// <summary>
    /// Implementations receive the current format and return the one to use, either replacing the
    /// value or replacing the appearance.
    /// </summary>
    public interface IGroupGridCellFormatter
    {
        CellImageDisplayStyle DisplayStyle { get; }
        GroupGridCellFormat FormatValue(GroupGridCellFormat CurrentFormat);
        GroupGridCellFormat FormatAppearance(GroupGridCellFormat CurrentFormat);
    }
}
