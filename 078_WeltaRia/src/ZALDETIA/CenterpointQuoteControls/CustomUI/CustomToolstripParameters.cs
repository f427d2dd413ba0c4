/*
 * Holds the parameters for custom toolstrip and contact-data hooks. The toolstrip stays null until
 * assigned, and only the app object is set at construction.
 */
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.CenterpointQuoteControls.CustomUI
{
    public class CustomToolStripParameters
    {
        public CustomToolStripParameters(clsApplicationObject appObject)
        {
            this.AppObject = appObject;
        }

        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject { get; set; }

        public ToolStrip CustomToolstrip { get; set; }
    }

    public class CustomContactDataParameters
    {
        #region Properties

        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject { get; set; }

        #endregion
    }
}
