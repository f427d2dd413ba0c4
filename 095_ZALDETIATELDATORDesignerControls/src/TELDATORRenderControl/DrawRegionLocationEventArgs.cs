/*
 * Carries two points for an event: a location and a translated location, both set once in the
 * constructor and read-only afterwards.
 */
using System;
using System.Drawing;

namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    public class DrawRegionLocationEventArgs : EventArgs
    {
        private PointF oLocation = new PointF();
        private PointF oTranslatedLocation = new PointF();

        /// <summary>
        /// PointF is a struct, so these args hold their own copies of both points.
        /// </summary>
        public DrawRegionLocationEventArgs(PointF NewLocation, PointF NewTranslatedLocation)
        {
            this.oLocation = NewLocation;
            this.oTranslatedLocation = NewTranslatedLocation;
        }

        public PointF Location
        {
            get { return this.oLocation; }
        }

        public PointF TranslatedLocation
        {
            get { return this.oTranslatedLocation; }
        }
    }
}
