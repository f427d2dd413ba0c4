/*
 * Subclasses the MindFusion scheduling Theme and, when constructed, sets a pale blue background, a
 * light steel-blue item fill and steel-blue item borders on all four sides.
 */
using System.Drawing;
using MindFusion.Scheduling.WinForms;

namespace ResourceSchedulingThemes
{
    /// <summary>The blue look that the resource scheduling calendars apply.</summary>
    public class BlueTheme : Theme
    {
        public BlueTheme()
        {
            BackColor = Color.AliceBlue;
            ItemStyle.FillColor = Color.LightSteelBlue;
            ItemStyle.BorderTopColor = ItemStyle.BorderLeftColor = ItemStyle.BorderBottomColor = ItemStyle.BorderRightColor = Color.SteelBlue;
        }
    }
}
