using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// GenericWPFButton that supports a solid color, rectangular background with a hover effect brush and a rectangular border.
    /// </summary>
    public class SolidColorRectangularWPFButton : GenericWPFButton
    {
        public SolidColorRectangularWPFButton()
            : base()
        {
            // Set as a local value, which outranks any Template setter in a Style applied later.
            Template = (ControlTemplate)AssessmentButton.SharedButtonResources["ctSolidColorRectangularWPFButton"];
        }
    }
}
