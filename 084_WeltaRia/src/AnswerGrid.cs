using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace WeltaRia
{
    /// <summary>
    /// The call-size grid: width and height headers and one cell per width/height pair.
    /// </summary>
    public class AnswerGrid : IAnswerGrid<AnswerGridCell, AnswerGridHeader>
    {
        public List<AnswerGridHeader> Widths { get; set; } = new List<AnswerGridHeader>();
        public List<AnswerGridHeader> Heights { get; set; } = new List<AnswerGridHeader>();
        public AnswerGridHeader Header { get; set; } = new AnswerGridHeader();
        public string WidthsHeader { get; set; }
        public string HeightsHeader { get; set; }
        public List<List<AnswerGridCell>> Answers { get; set; } = new List<List<AnswerGridCell>>();
        /// <summary>The dimension that enters the size by its look (overall) dimensions beside the grid.</summary>
        public string EnterByLookDimensionsDimensionName { get; set; }
    }

    /// <summary>The lines of text of a grid header.</summary>
    public class AnswerGridHeader : ObservableCollection<string>
    {
    }

    public class AnswerGridCell : IAnswerGridCell
    {
        public AnswerGridCell() { }

        /// <summary>A cell of that text, its image of that name drawn at that size.</summary>
        public AnswerGridCell(string displayText, double imageWidth, double imageHeight, string imageName)
        {
            DisplayText = displayText; ImageWidth = imageWidth; ImageHeight = imageHeight; ImageName = imageName;
        }

        public double ImageWidth { get; set; }
        public double ImageHeight { get; set; }
        public string DisplayText { get; set; }
        public WindowCallSizeAnswer CallSizeAnswer { get; set; }
        public string ImageName { get; set; }
    }
}
