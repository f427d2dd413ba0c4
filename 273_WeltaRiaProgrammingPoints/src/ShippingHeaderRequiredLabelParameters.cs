/*
 * Carries a text length, label text and label colour for a shipping header label. The constructor
 * sets none of them, so they start at 0, null and Color.Empty.
 */
using ZALDETIA.ApplicationObject;
using System.Drawing;

namespace WeltaRia.ProgrammingPoints
{
    public class ShippingHeaderRequiredLabelParameters : BaseProgrammingPointParams
    {
        public int TextBoxStrLength { get; set; }
        public string LabelText { get; set; }
        public Color LabelForeColor { get; set; }

        public ShippingHeaderRequiredLabelParameters(clsApplicationObject appObject)
            : base(appObject)
        {
        }
    }
}
