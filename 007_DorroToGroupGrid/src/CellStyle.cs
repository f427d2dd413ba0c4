/*
 * Holds the display settings for a grid cell: background and foreground colours, font and iGrid
 * text alignment.
 */
using System.Drawing;
using TenTec.Windows.iGridLib;

namespace DorroTo.GroupGrid
{
    [System.Serializable]
    public class CellStyle
    {
        public CellStyle() { }

        public Color BackgroundColor { get; set; }
        public Font Font { get; set; }
        public Color ForegroundColor { get; set; }
        public iGContentAlignment TextAlign { get; set; }
    }
}
