/*
 * Holds the grid's check-box settings and the style used for checked rows. Enabling sets the
 * style's colours to AliceBlue on Black and shows check boxes. Disabling hides them and leaves the
 * style's colours unset. Either way CheckOnSelect and InvertCheckOnSelect start false.
 */
using System;

using TenTec.Windows.iGridLib;
using System.Drawing;

namespace DorroTo.GroupGrid
{
    [Serializable]
    public class CheckBoxBehavior
    {
        public CheckBoxBehavior(bool Enable)
        {
            this.CheckedStyle = new CellStyle();
            if (Enable)
            {
                this.CheckedStyle.BackgroundColor = Color.AliceBlue;
                this.CheckedStyle.ForegroundColor = Color.Black;
                ShowCheckBoxes = true;
                this.CheckOnSelect = false;
                this.InvertCheckOnSelect = false;
            }
            else
            {
                ShowCheckBoxes = false;
                this.CheckOnSelect = false;
                this.InvertCheckOnSelect = false;
            }
        }

        /// <summary>
        /// Delegates to the disabled form, so a default-built instance shows no check boxes.
        /// </summary>
        public CheckBoxBehavior()
            : this(false)
        { }

        public CellStyle CheckedStyle { get; set; }
        public bool CheckOnSelect { get; set; }
        public bool InvertCheckOnSelect { get; set; }
        public bool ShowCheckBoxes { get; set; }
    }
}
