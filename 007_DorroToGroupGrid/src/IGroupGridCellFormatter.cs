/*
 * Lets a column plug in custom cell formatting. Each method receives the current
 * GroupGridCellFormat and returns the one to use, and DisplayStyle chooses text, image or both.
 */
namespace DorroTo.GroupGrid
{
    public enum CellImageDisplayStyle
    {
        Text, Image, ImageAndText
    }

    public interface IGroupGridCellFormatter
    {
        CellImageDisplayStyle DisplayStyle { get; }
        GroupGridCellFormat FormatValue(GroupGridCellFormat CurrentFormat);
        GroupGridCellFormat FormatAppearance(GroupGridCellFormat CurrentFormat);
    }
}
